' Converts carta porte consignment data between the stored entity model and the EDICartaPorte XML
' model, in both directions. On export, CreateEDIXMLFile loads a stored complement through the DAL
' and OperacionBAL, and CreateEDICCPByCCartaPorte maps it onto the EDI object graph. The result is
' serialized, DeleteXmlAttributes drops the date and distance attributes that do not fit each
' stop's type, and the text is written to disk. On import, InsertCCartaPorteByEDI cleans the XML
' with applyXMLFormat, rebuilds the complement with CreateCCPByEDIXMLFile and the header row with
' SetDataEntityEDICartaPorte, and saves both through one DAL call. Both collaborators are created
' in the constructor, and ConnectionString must be set on the DAL before any database call.
' GetTemplateFields describes the stored header for the eBook manager, and ImportDocument produces
' a result row per file and moves the file to a processed or error folder.
Imports System.IO
Imports System.Text
Imports System.Linq
Imports System.Xml
Imports System.Xml.Linq
Imports System.Xml.XPath


Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak

Imports CartaPorteCore.EntityObjects
Imports CartaPorteCore.General
Imports CartaPorteCore.General.CLS_Enumeradores
Imports EDICartaPorteCore
Imports EDICartaPorteCore.EDICartaPorte30

Imports EDICartaPorteCore.Funciones

Namespace BusinessLayer
    Partial Public Class CLS_EDICartaPorte_BAL

#Region "Declarations"

        ''' <summary>
        ''' Written as the Version of the single template that GetBookStructure builds.
        ''' </summary>
        Public Const TemplateVersion As String = "1.0.0.0"
        ''' <summary>
        ''' Used as the book name, the header table name, the template description, and the name of
        ''' the output folder in CreateEDIXMLFile, so changing it affects all four.
        ''' </summary>
        Public Const BookName As String = "EDICartaPorte"

        ''' <summary>
        ''' Created in the constructor and never replaced; every database call and the
        ''' ConnectionString property go through this one instance.
        ''' </summary>
        Protected EDICartaPorteDAL As CartaPorteCore.DataLayer.CLS_EDICartaPorte_DAL
        ''' <summary>
        ''' Declared with no As clause, so it is typed Object and the GetOperacionCartaPorte call in
        ''' GetCartaPorteById is resolved at run time against the CLS_OperacionCartaPorte_BAL
        ''' assigned in the constructor.
        ''' </summary>
        Private OperacionBAL

#End Region

#Region "Properties"

        ''' <summary>
        ''' Has no backing field of its own; reads and writes pass straight to the DAL, so it can be
        ''' set at any point after construction and the DAL sees the value at once.
        ''' </summary>
        Public Property ConnectionString() As String
            Get
                Return EDICartaPorteDAL.ConnectionString
            End Get
            Set(ByVal Value As String)
                EDICartaPorteDAL.ConnectionString = Value
            End Set
        End Property

#End Region

#Region "Methods"

#Region "Constructors"

        ''' <summary>
        ''' Both collaborators are built here and nothing checks them for Nothing later, so any
        ''' other constructor added to this partial class must create them too.
        ''' </summary>
        Public Sub New()
            OperacionBAL = New CartaPorteCore.BusinessLayer.CLS_OperacionCartaPorte_BAL
            EDICartaPorteDAL = New CartaPorteCore.DataLayer.CLS_EDICartaPorte_DAL
        End Sub

#End Region

#Region "PUBLIC FUNCTIONS"

#Region "GENERAL"
        ''' <summary>
        ''' Regresa la estructura del libro para el manejador general de libros eBook
        ''' </summary>
        ''' <param name="AssemblyName">assembly en el que se encuentra este libro</param>
        ''' <returns></returns>
        ''' <remarks>
        ''' </remarks>
        Public Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
            ' Builds the descriptor the eBook manager uses to find the header table (BookName) and
            ' the detail table "EDICartaPorteDET", with one template whose fields come from
            ' GetTemplateFields.
            Dim BookTitle As String
            Dim BookInfo As CLS_BookInfo
            Dim Template As CLS_Template
            Try
                BookTitle = String.Format("Book {0}", BookName)
                BookInfo = New CLS_BookInfo
                With BookInfo
                    .Name = BookName
                    .Description = "Datos generales del EDI Carta Porte."
                    .HeaderTableName = BookName
                    .DetailTableName = "EDICartaPorteDET"
                    .Status = CLS_BookInfo.eStatus.ACTIVE
                End With
                'Definir las propiedades del Template 1
                Template = New CLS_Template()
                With Template
                    .Version = TemplateVersion
                    .Description = BookName
                    ' GetTemplateFields is Overridable, so a derived class can change the field
                    ' layout without touching this method.
                    .Fields = GetTemplateFields() 'se genera en template 1
                End With
                Return New CLS_BookStructure(AssemblyName, BookInfo, BookTitle, Template)
            Catch ex As Exception
                ' Any failure is written to the console and then thrown again as a new Exception
                ' that carries only the prefixed message text.
                Dim msgErr As String = String.Format("GetBookStructure: {0}", ex.Message)
                Console.WriteLine(msgErr)
                Throw New Exception(msgErr)
            End Try
        End Function
        ''' <summary>
        ''' Genera los campos del template
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overridable Function GetTemplateFields() As CLS_Template_Field_Collection
            Dim Fields As CLS_Template_Field_Collection
            Dim eField As CLS_Template_Fields
            ' Every field below goes in section "E". Each field reads Fields.Count before it is
            ' added, so its position follows from its order in this method. Moving a block changes
            ' both its Y coordinate and its TabIndex.
            Fields = New CLS_Template_Field_Collection()

            'El orden dentro de la sección siempre
            'será el especificado en el parámetro
            'TabIndex, de menor a mayor. Debe de
            'iniciar con cero.
            '
            eField = New CLS_Template_Fields()
            With eField
                .Description = "Version"
                .SectionType = "E"c
                .FieldType = "TEXTO"
                .FieldName = "Version"
                .Length = 10
                .Coord_X = 5
                ' Fields are stacked 21 units apart from a 5-unit margin: the first field (Count
                ' 0) sits at Y 5, the second at 26 and the third at 47.
                .Coord_Y = 5 + Fields.Count * 21
                .Width = 112
            End With
            Fields.Add(eField)

            eField = New CLS_Template_Fields()
            With eField
                .Description = "IdentificadorUUID"
                .SectionType = "E"c
                .FieldType = "TEXTO"
                .FieldName = "IdentificadorUUID"
                .Length = 150
                .Coord_X = 5
                .Coord_Y = 5 + Fields.Count * 21
                .Width = 112
            End With
            Fields.Add(eField)

            eField = New CLS_Template_Fields()
            With eField
                .Description = "S_NumeroGuiaIdentificacion"
                .SectionType = "E"c
                .FieldType = "TEXTO"
                ' TabIndex grows by 4 per field already added. Here Count is 2, so this field gets
                ' 8, the next gets 12, and so on down the list.
                .TabIndex = Fields.Count * 4
                .FieldName = "S_NumeroGuiaIdentificacion"
                .Length = 50
                .Coord_X = 5
                .Coord_Y = 5 + Fields.Count * 21
                .Width = 112
            End With
            Fields.Add(eField)

            eField = New CLS_Template_Fields()
            With eField
                .Description = "S_DescripcionGuiaIdentificacion"
                .SectionType = "E"c
                .FieldType = "TEXTO"
                .TabIndex = Fields.Count * 4
                .FieldName = "S_DescripcionGuiaIdentificacion"
                .Length = 500
                .Coord_X = 5
                .Coord_Y = 5 + Fields.Count * 21
                .Width = 112
            End With
            Fields.Add(eField)

            eField = New CLS_Template_Fields()
            With eField
                .Description = "S_PesoGuiaIdentificacion"
                .SectionType = "E"c
                .FieldType = "TEXTO"
                .TabIndex = Fields.Count * 4
                .FieldName = "S_PesoGuiaIdentificacion"
                .Length = 100
                .Coord_X = 5
                .Coord_Y = 5 + Fields.Count * 21
                .Width = 112
            End With
            Fields.Add(eField)

            eField = New CLS_Template_Fields()
            With eField
                .Description = "Instrucion"
                .SectionType = "E"c
                .FieldType = "TEXTO"
                .TabIndex = Fields.Count * 4
                .FieldName = "Instruccion"
                .Length = 1000
                .Coord_X = 5
                .Coord_Y = 5 + Fields.Count * 21
                .Width = 112
            End With
            Fields.Add(eField)

            eField = New CLS_Template_Fields()
            With eField
                .Description = "S_RFCRemitente"
                .SectionType = "E"c
                .FieldType = "TEXTO"
                .TabIndex = Fields.Count * 4
                .FieldName = "S_RFCRemitente"
                .Length = 20
                .Coord_X = 5
                .Coord_Y = 5 + Fields.Count * 21
                .Width = 112
            End With
            Fields.Add(eField)

            eField = New CLS_Template_Fields()
            With eField
                .Description = "RFCPagador"
                .SectionType = "E"c
                .FieldType = "TEXTO"
                .TabIndex = Fields.Count * 4
                .FieldName = "RFCPagador"
                .Length = 20
                .Coord_X = 5
                .Coord_Y = 5 + Fields.Count * 21
                .Width = 112
            End With
            Fields.Add(eField)

            eField = New CLS_Template_Fields()
            With eField
                .Description = "IDRemitente"
                .SectionType = "E"c
                ' The three ID fields use the "NUMERO" field type, which matches the numeric
                ' IDRemitente, IDContratante and IDPagador copied by SetDataEntityEDICartaPorte.
                .FieldType = "NUMERO"
                .TabIndex = Fields.Count * 4
                .FieldName = "IDRemitente"
                .Length = 50
                .Coord_X = 5
                .Coord_Y = 5 + Fields.Count * 21
                .Width = 112
            End With
            Fields.Add(eField)

            eField = New CLS_Template_Fields()
            With eField
                .Description = "IDContratante"
                .SectionType = "E"c
                .FieldType = "NUMERO"
                .TabIndex = Fields.Count * 4
                .FieldName = "IDContratante"
                .Length = 50
                .Coord_X = 5
                .Coord_Y = 5 + Fields.Count * 21
                .Width = 112
            End With
            Fields.Add(eField)

            eField = New CLS_Template_Fields()
            With eField
                .Description = "IDPagador"
                .SectionType = "E"c
                .FieldType = "NUMERO"
                .TabIndex = Fields.Count * 4
                .FieldName = "IDPagador"
                .Length = 50
                .Coord_X = 5
                .Coord_Y = 5 + Fields.Count * 21
                .Width = 112
            End With
            Fields.Add(eField)

            eField = New CLS_Template_Fields()
            With eField
                .Description = "SecuenciaEntradaOSalidaDelPais"
                .SectionType = "E"c
                .FieldType = "TEXTO"
                .TabIndex = Fields.Count * 4
                .FieldName = "SecuenciaEntraOSalidaDelPais"
                .Length = 500
                .Coord_X = 5
                .Coord_Y = 5 + Fields.Count * 21
                .Width = 112
            End With
            Fields.Add(eField)

            eField = New CLS_Template_Fields()
            With eField
                .Description = "S_NombreRemitente"
                .SectionType = "E"c
                .FieldType = "TEXTO"
                .TabIndex = Fields.Count * 4
                .FieldName = "NombreRemitente"
                .Length = 100
                .Coord_X = 5
                .Coord_Y = 5 + Fields.Count * 21
                .Width = 112
            End With
            Fields.Add(eField)

            eField = New CLS_Template_Fields()
            With eField
                .Description = "S_NumRegIdTrib"
                .SectionType = "E"c
                .FieldType = "TEXTO"
                .TabIndex = Fields.Count * 4
                .FieldName = "S_NumRegIdTrib"
                .Length = 100
                .Coord_X = 5
                .Coord_Y = 5 + Fields.Count * 21
                .Width = 112
            End With
            Fields.Add(eField)

            eField = New CLS_Template_Fields()
            With eField
                .Description = "S_ResidenciaFiscal"
                .SectionType = "E"c
                .FieldType = "TEXTO"
                .TabIndex = Fields.Count * 4
                .FieldName = "S_ResidenciaFiscal"
                .Length = 30
                .Coord_X = 5
                .Coord_Y = 5 + Fields.Count * 21
                .Width = 112
            End With
            Fields.Add(eField)

            eField = New CLS_Template_Fields()
            With eField
                .Description = "S_TranspInternacional"
                .SectionType = "E"c
                ' The "SINO" type pairs with SetDataEntityEDICartaPorte, which stores this value
                ' as the Boolean text produced by ToString ("True" or "False").
                .FieldType = "SINO"
                .TabIndex = Fields.Count * 4
                .FieldName = "S_TranspInternacional"
                .Length = 20
                .Coord_X = 5
                .Coord_Y = 5 + Fields.Count * 21
                .Width = 112
            End With
            Fields.Add(eField)

            eField = New CLS_Template_Fields()
            With eField
                .Description = "S_EntradaMercancia"
                .SectionType = "E"c
                .FieldType = "TEXTO"
                .TabIndex = Fields.Count * 4
                .FieldName = "S_EntradaMercancia"
                .Length = 50
                .Coord_X = 5
                .Coord_Y = 5 + Fields.Count * 21
                .Width = 112
            End With
            Fields.Add(eField)

            eField = New CLS_Template_Fields()
            With eField
                .Description = "S_SalidaMercancia"
                .SectionType = "E"c
                .FieldType = "TEXTO"
                .TabIndex = Fields.Count * 4
                .FieldName = "S_SalidaMercancia"
                .Length = 50
                .Coord_X = 5
                .Coord_Y = 5 + Fields.Count * 21
                .Width = 112
            End With
            Fields.Add(eField)

            eField = New CLS_Template_Fields()
            With eField
                .Description = "S_ViaEntrada"
                .SectionType = "E"c
                .FieldType = "TEXTO"
                .TabIndex = Fields.Count * 4
                .FieldName = "ViaEntrada"
                .Length = 50
                .Coord_X = 5
                .Coord_Y = 5 + Fields.Count * 21
                .Width = 112
            End With
            Fields.Add(eField)

            eField = New CLS_Template_Fields()
            With eField
                .Description = "S_ViaSalida"
                .SectionType = "E"c
                .FieldType = "TEXTO"
                .TabIndex = Fields.Count * 4
                .FieldName = "ViaSalida"
                .Length = 50
                .Coord_X = 5
                .Coord_Y = 5 + Fields.Count * 21
                .Width = 112
            End With
            Fields.Add(eField)

            eField = New CLS_Template_Fields()
            With eField
                .Description = "S_PaisOrigen"
                .SectionType = "E"c
                .FieldType = "TEXTO"
                .TabIndex = Fields.Count * 4
                .FieldName = "PaisOrigen"
                .Length = 50
                .Coord_X = 5
                .Coord_Y = 5 + Fields.Count * 21
                .Width = 112
            End With
            Fields.Add(eField)

            eField = New CLS_Template_Fields()
            With eField
                .Description = "S_PaisDestino"
                .SectionType = "E"c
                .FieldType = "TEXTO"
                .TabIndex = Fields.Count * 4
                .FieldName = "PaisDestino"
                .Length = 50
                .Coord_X = 5
                .Coord_Y = 5 + Fields.Count * 21
                .Width = 112
            End With
            Fields.Add(eField)

            eField = New CLS_Template_Fields()
            With eField
                .Description = "CartaPorteID"
                .SectionType = "E"c
                .FieldType = "NUMERO"
                .TabIndex = Fields.Count * 4
                .FieldName = "CartaPorteID"
                .Length = 50
                .Coord_X = 5
                .Coord_Y = 5 + Fields.Count * 21
                ' This is the only field narrower than the 112 width used elsewhere; it holds the
                ' id that InsertCCartaPorteByEDI writes back after saving.
                .Width = 50
            End With
            Fields.Add(eField)

            eField = New CLS_Template_Fields()
            With eField
                .Description = "EDICPXML"
                .SectionType = "E"c
                .FieldType = "TEXTO"
                .TabIndex = Fields.Count * 4
                .FieldName = "EDICPXML"
                ' Sized for the whole XML text that SetDataEntityEDICartaPorte keeps in EDICPXML,
                ' which is why it is far longer than any other field.
                .Length = 9000
                .Coord_X = 5
                .Coord_Y = 5 + Fields.Count * 21
                .Width = 112
            End With
            Fields.Add(eField)
            'TERMINA PLANTILLA DE OPERACIÓN

            GetTemplateFields = Fields
        End Function

#End Region

#Region "EDI"
        ''' <summary>
        ''' Genera el archivo xml del CCartaPorteEDI
        ''' </summary>
        ''' <param name="IdComplementoCartaPorte">Identificador del carta porte</param>
        Public Sub CreateEDIXMLFile(ByVal IdComplementoCartaPorte As Integer)
            ' Runs the whole export for one complement id: build the EDI object, serialize it,
            ' strip the attributes that do not fit each stop type, then write the file.
            Try

                Dim ccpbyedi_xml_info As String = EDICartaPorteCore.Funciones.FuncionesEDICP.Serialize(Me.CreateEDICCPByCCartaPorte(IdComplementoCartaPorte))
                ' Serialization writes both date attributes and KMDelTramo on every stop. This
                ' pass removes the ones that do not apply to origin or destination stops, so it
                ' must run before the text is saved.
                ccpbyedi_xml_info = CLS_EDICartaPorte_BAL.DeleteXmlAttributes(ccpbyedi_xml_info)
                ' The folder sits under the process's current working directory, so the output
                ' location depends on where the program was started, not on where the assembly
                ' lives.
                Dim id_file As String = Path.Combine(Environment.CurrentDirectory, BookName)
                If Not Directory.Exists(id_file) Then : Directory.CreateDirectory(id_file) : End If
                ' The file name holds only the id, so id 42 becomes "CartaPorte_42.xml".
                ' File.WriteAllText replaces any earlier export of the same id.
                File.WriteAllText(Path.Combine(id_file, String.Format("CartaPorte_{0}.xml", IdComplementoCartaPorte)), ccpbyedi_xml_info)

            Catch ex As Exception
                ' The original exception is kept as the inner exception, so the failing step in
                ' CreateEDICCPByCCartaPorte stays visible.
                Throw New Exception(String.Format("CreateEDIXMLFile: {0}", ex.Message), ex)
            End Try
        End Sub

        Public Function CreateEDICCPByCCartaPorte(ByVal IdComplementoCartaPorte As Integer) As EDICartaPorte30.EDICartaPorte
            Try

                ' Goes through CreateDataSetCartaPorte and GetCartaPorteById: the DAL returns a
                ' DataSet, and OperacionBAL turns it into the complement entity.
                Dim oComplemento As CLS_ComplementoCartaPorte_Info = Me.CreateDataSetCartaPorte(IdComplementoCartaPorte)
                If oComplemento Is Nothing Then
                    Throw New Exception(String.Format("El Carta Porte con Id {0} no existe, favor de verificar.", IdComplementoCartaPorte))
                End If

                Dim ocpEDI As New EDICartaPorte30.EDICartaPorte()
                Dim esTranspInternacional = oComplemento.TransporteInternacional

                Dim destino As New CartaPorteCore.EntityObjects.CLS_CartaPorteUbicacion_Info
                Dim origen As New CartaPorteCore.EntityObjects.CLS_CartaPorteUbicacion_Info
                ' The New instances above are replaced straight away. destino is the first DESTINO
                ' stop not flagged Intermedio, and origen is the first ORIGEN stop; either is
                ' Nothing when no stop matches.
                destino = oComplemento.Ubicaciones.Where(Function(t) (t.TipoUbicacion = CartaPorteCore.General.CLS_Enumeradores.eTipoUbicacion.DESTINO And t.Intermedio = False)).ElementAtOrDefault(0)
                origen = oComplemento.Ubicaciones.Where(Function(t) t.TipoUbicacion = CartaPorteCore.General.CLS_Enumeradores.eTipoUbicacion.ORIGEN).ElementAtOrDefault(0)

                ' The header block is filled only when both an origin and a destination were
                ' found. Without them the header keeps its defaults, but the route, goods and
                ' vehicle sections below are still built.
                If origen IsNot Nothing And destino IsNot Nothing Then
                    With ocpEDI
                        .IDContratante = 0
                        ' Each value that has a Specified partner is left at 0 with the flag
                        ' False, because XmlSerializer leaves out a member whose Specified flag is
                        ' False.
                        .IDContratanteSpecified = False
                        ' A new GUID is made on every call, so exporting the same complement twice
                        ' yields two different IdentificadorUUID values.
                        .IdentificadorUUID = Guid.NewGuid.ToString()
                        .IDPagador = 0
                        .IDPagadorSpecified = False
                        .IDRemitente = 0
                        .IDRemitenteSpecified = False
                        .Instruccion = Nothing
                        .ReferenciaGuia = Nothing
                        ' The contracting party's RFC comes from the destination stop, while the
                        ' sender's name, RFC and tax data below come from the origin stop.
                        .RFCContratante = destino.RFC
                        .RFCPagador = Nothing
                        .SecuenciaEntradaOSalidaDelPais = 0
                        .SecuenciaEntradaOSalidaDelPaisSpecified = False
                        .S_DescripGuiaIdentificacion = 0
                        .S_DescripGuiaIdentificacionSpecified = False
                        .S_NombreRemitente = origen.Nombre
                        .S_NumRegIdTrib = origen.NumRegIdTrib
                        .S_PesoGuiaIdentificacion = 0
                        .S_PesoGuiaIdentificacionSpecified = False
                        ' ResidenciaFiscal must be the exact member name of Cat_Pais, because
                        ' Enum.Parse is called without ignoreCase. When it is Nothing the value
                        ' stays 0 and the Specified flag stays False, so nothing is written.
                        .S_ResidenciaFiscal = If(origen.ResidenciaFiscal IsNot Nothing, System.Enum.Parse(GetType(Cat_Pais), origen.ResidenciaFiscal), 0)
                        .S_ResidenciaFiscalSpecified = If(origen.ResidenciaFiscal IsNot Nothing, True, False)
                        .S_RFCRemitente = origen.RFC
                        ' Marks the document as the 3.0 layout, which CreateCCPByEDIXMLFile
                        ' mirrors by setting Version "3.0" on import.
                        .Version = EDICartaPorteVersion.Item30

                        If esTranspInternacional Then
                            .S_EntradaMerc = If(((oComplemento.EntradaSalidaMercancia <> 0) AndAlso ((oComplemento.EntradaSalidaMercancia = 0))), System.Enum.Parse(GetType(EDICartaPorteS_EntradaMerc), "Entrada"), 0)
                            ' Only an ENTRADA movement turns on the entry flag; the exit flag
                            ' below is its counterpart, so at most one of the two is serialized.
                            .S_EntradaMercSpecified = oComplemento.EntradaSalidaMercancia = eEntradaSalidaMercancia.ENTRADA
                            ' Both country codes must be Cat_Pais member names, taken from the
                            ' domicile of the destination and origin stops chosen above.
                            .S_PaisDestino = System.Enum.Parse(GetType(Cat_Pais), destino.Domicilio.Pais)
                            .S_PaisDestinoSpecified = If(destino.Domicilio.Pais IsNot Nothing, True, False)
                            .S_PaisOrigen = System.Enum.Parse(GetType(Cat_Pais), origen.Domicilio.Pais)
                            .S_PaisOrigenSpecified = If(origen.Domicilio.Pais IsNot Nothing, True, False)
                            ' A SALIDA movement sets the exit value to the parsed "Salida" member;
                            ' any other movement leaves 0 with its flag False.
                            .S_SalidaMerc = If(((oComplemento.EntradaSalidaMercancia <> 0) AndAlso ((oComplemento.EntradaSalidaMercancia = eEntradaSalidaMercancia.SALIDA))), System.Enum.Parse(GetType(EDICartaPorteS_EntradaMerc), "Salida"), 0)
                            .S_SalidaMercSpecified = oComplemento.EntradaSalidaMercancia = eEntradaSalidaMercancia.SALIDA
                            .S_TranspInternac = System.Enum.Parse(GetType(EDICartaPorteS_TranspInternac), "Sí")
                            ' The one ViaEntradaSalida value on the entity is sent to the entry
                            ' field or the exit field depending on the movement, and the other
                            ' field stays Nothing.
                            .S_ViaEntrada = If(oComplemento.EntradaSalidaMercancia = eEntradaSalidaMercancia.ENTRADA, oComplemento.ViaEntradaSalida, Nothing)
                            .S_ViaSalida = If(oComplemento.EntradaSalidaMercancia = eEntradaSalidaMercancia.SALIDA, oComplemento.ViaEntradaSalida, Nothing)
                        Else
                            ' A domestic transport only marks "No"; the country, movement and
                            ' route fields keep their defaults and are not written.
                            .S_TranspInternac = System.Enum.Parse(GetType(EDICartaPorteS_TranspInternac), "No")
                        End If
                    End With
                End If

                ' A Ruta is created even when the header block was skipped, so later code can
                ' always dereference ocpEDI.Ruta.
                ocpEDI.Ruta = New EDICartaPorteRuta()
                ocpEDI.Ruta.IDRuta = Nothing
                ocpEDI.Ruta.IDTarifaConvenio = Nothing
                ocpEDI.Ruta.Instruccion = Nothing

                ' These lists map a location id to its sequence number, stored as text. SortedList
                ' orders entries by key, so the loops below visit origins and destinations by id
                ' order, not by stop order. A repeated id makes Add throw.
                Dim listEDIorigenSec As New SortedList(Of String, String)
                Dim listEDIdestinoSec As New SortedList(Of String, String)
                If oComplemento.Ubicaciones IsNot Nothing Then


                    Dim ListOriginDestination As New List(Of EDICartaPorte30.EDICartaPorteRutaUbicacionParada)
                    Dim oEDIRutaorigen As EDICartaPorte30.EDICartaPorteRutaUbicacionParada
                    ' Sequence numbers start at 1 and count every stop in list order, so a stop
                    ' that is neither origin nor destination still uses up a number.
                    Dim secuencia = 1
                    For Each oCCartaPorteUbicacion In oComplemento.Ubicaciones
                        oEDIRutaorigen = New EDICartaPorte30.EDICartaPorteRutaUbicacionParada
                        With oEDIRutaorigen
                            .AccionRealizar = 0
                            .AccionRealizarSpecified = False
                            .DescripcionDeAccionRealizar = Nothing
                            .Instruccion = Nothing
                            ' DistanciaRecorrida is text here and is converted to the numeric
                            ' KMDelTramo. An empty value gives 0 and turns off the Specified flag.
                            .KMDelTramo = If(String.IsNullOrEmpty(oCCartaPorteUbicacion.DistanciaRecorrida), 0, oCCartaPorteUbicacion.DistanciaRecorrida)
                            .KMDelTramoSpecified = If(String.IsNullOrEmpty(oCCartaPorteUbicacion.DistanciaRecorrida), False, True)
                            .Latitud = 0
                            .LatitudSpecified = False
                            .Longitud = 0
                            .LongitudSpecified = False
                            ' Only one date slot is real: destinations get the arrival time and
                            ' origins the departure time. The other slot holds New Date(), which
                            ' DeleteXmlAttributes removes and which CreateCCPByEDIXMLFile
                            ' recognizes on import.
                            .S_FechaHoraLlegada = If(oCCartaPorteUbicacion.TipoUbicacion = eTipoUbicacion.DESTINO, oCCartaPorteUbicacion.FechaHora, New Date())
                            .S_FechaHoraSalida = If(oCCartaPorteUbicacion.TipoUbicacion = eTipoUbicacion.ORIGEN, oCCartaPorteUbicacion.FechaHora, New Date())
                            ' Origins get the "OR" prefix and every other stop gets "DE", so
                            ' "000123" becomes "OR000123". The importer strips the prefix only
                            ' from 8-character values, so 6-character ids round-trip.
                            .S_IDUbicacion = If(oCCartaPorteUbicacion.TipoUbicacion = eTipoUbicacion.ORIGEN, "OR" & oCCartaPorteUbicacion.IDUbicacion, "DE" & oCCartaPorteUbicacion.IDUbicacion)
                            .S_NavegacionTrafico = oCCartaPorteUbicacion.NavegacionTrafico
                            .S_NavegacionTraficoSpecified = If(String.IsNullOrEmpty(oCCartaPorteUbicacion.NavegacionTrafico), False, True)
                            .S_NombreDestinatario = oCCartaPorteUbicacion.Nombre
                            .S_NombreEstacion = oCCartaPorteUbicacion.NombreEstacion
                            .S_NumEstacion = oCCartaPorteUbicacion.NumEstacion
                            .S_NumRegIdTrib = oCCartaPorteUbicacion.NumRegIdTrib
                            ' Only a non-empty ResidenciaFiscal is parsed, and it must be a
                            ' Cat_Pais member name; otherwise the value is 0 and not written.
                            .S_ResidenciaFiscal = If(Not String.IsNullOrEmpty(oCCartaPorteUbicacion.ResidenciaFiscal), [Enum].Parse(GetType(Cat_Pais), oCCartaPorteUbicacion.ResidenciaFiscal), 0)
                            .S_ResidenciaFiscalSpecified = If(Not String.IsNullOrEmpty(oCCartaPorteUbicacion.ResidenciaFiscal), True, False)
                            .S_RFCDestinatario = oCCartaPorteUbicacion.RFC
                            .S_TipoEstacion = oCCartaPorteUbicacion.TipoEstacion

                            If oCCartaPorteUbicacion.TipoUbicacion = eTipoUbicacion.ORIGEN Then
                                ' Only origin and destination stops are put in the lookup lists
                                ' and given a Secuencia. The integer is stored as its text form,
                                ' for example "1".
                                listEDIorigenSec.Add(oCCartaPorteUbicacion.IDUbicacion, secuencia)
                                .Secuencia = secuencia
                            Else
                                If oCCartaPorteUbicacion.TipoUbicacion = eTipoUbicacion.DESTINO Then
                                    listEDIdestinoSec.Add(oCCartaPorteUbicacion.IDUbicacion, secuencia)
                                    .Secuencia = secuencia
                                End If
                            End If
                        End With

                        Dim oDomicilio = oCCartaPorteUbicacion.Domicilio
                        ' The empty Domicilio is replaced on the next line. DatosDomicilio with
                        ' IsEDI True returns an EDI Domicilio with blank contact, mail and phone.
                        ' The cast is needed because DatosDomicilio returns Object. Each stop must
                        ' carry a Domicilio, since its members are read without a check.
                        oEDIRutaorigen.DatoContacto = New Domicilio
                        oEDIRutaorigen.DatoContacto = CType(DatosDomicilio(Nothing, Nothing, oDomicilio.Calle, oDomicilio.CodigoPostal, oDomicilio.Colonia, oDomicilio.Estado, oDomicilio.Localidad, oDomicilio.Municipio, oDomicilio.NumeroExterior, oDomicilio.NumeroInterior, oDomicilio.Pais, oDomicilio.Referencia, "", True), Domicilio)
                        ListOriginDestination.Add(oEDIRutaorigen)
                        secuencia += 1
                    Next

                    ' Stops are written in the same order as the entity list, so array position
                    ' and Secuencia agree for origin and destination stops.
                    ocpEDI.Ruta.UbicacionParada = ListOriginDestination.ToArray()
                End If

                If oComplemento IsNot Nothing Then
                    If oComplemento.Mercancias IsNot Nothing Then
                        ' i follows the position of the current goods item in Ruta.Mercancias so
                        ' its MercanciaUbicacion can be attached after the array is rebuilt.
                        Dim i As Integer = 0
                        Dim ListaEDImercancias As New List(Of EDICartaPorte30.EDICartaPorteRutaMercancia)
                        Dim ListEDImercanciaLotes As New List(Of EDICartaPorte30.EDICartaPorteRutaMercanciaMercanciaUbicacionSeriesLotes)
                        Dim sUnidadMedida As String = ""
                        Dim dLargo As Decimal = 0
                        Dim dAlto As Decimal = 0
                        Dim dAncho As Decimal = 0

                        For Each oCCartaPorteMercancia In oComplemento.Mercancias

                            If Not String.IsNullOrEmpty(oCCartaPorteMercancia.Dimensiones) Then
                                If oCCartaPorteMercancia.Dimensiones.Length > 5 Then
                                    ' Dimensiones is read as "largo/alto/anchoUNIT" and needs more
                                    ' than 5 characters. For "30/20/10cm", largo is 30, alto is
                                    ' 20, ancho is 10 and the unit is "cm". Only letters survive
                                    ' in the unit.
                                    sUnidadMedida = System.Text.RegularExpressions.Regex.Replace(oCCartaPorteMercancia.Dimensiones.Split("/").ElementAtOrDefault(2), "[^a-zA-Z]", "")

                                    dLargo = CDec(oCCartaPorteMercancia.Dimensiones.Split("/").ElementAtOrDefault(0))
                                    dAlto = CDec(oCCartaPorteMercancia.Dimensiones.Split("/").ElementAtOrDefault(1))
                                    dAncho = CDec(System.Text.RegularExpressions.Regex.Replace(oCCartaPorteMercancia.Dimensiones.Split("/").ElementAtOrDefault(2), "[^0-9]", ""))
                                End If
                            End If


                            Dim ocpEDImercancia = New EDICartaPorte30.EDICartaPorteRutaMercancia
                            With ocpEDImercancia
                                .CodigoCliente = Nothing
                                .CodigoDUN = Nothing
                                ' The goods key is carried in the EAN code field, and the importer
                                ' reads it back from CodigoEAN into Clave.
                                .CodigoEAN = oCCartaPorteMercancia.Clave
                                .CodigoProveedor = Nothing
                                .DimensionAltura = dAlto
                                ' A dimension is written only when it is greater than zero; a zero
                                ' or missing dimension keeps its Specified flag False.
                                .DimensionAlturaSpecified = If(dAlto > 0, True, False)
                                .DimensionAncho = dAncho
                                .DimensionAnchoSpecified = If(dAncho > 0, True, False)
                                .DimensionLargo = dLargo
                                .DimensionLargoSpecified = If(dLargo > 0, True, False)
                                .S_BienesTransp = oCCartaPorteMercancia.BienesTransportados
                                .S_ClaveSTCC = oCCartaPorteMercancia.ClaveSTCC
                                .S_ClaveUnidad = oCCartaPorteMercancia.ClaveUnidad
                                .S_CveMaterialPeligroso = oCCartaPorteMercancia.CveMaterialPeligroso
                                .S_Descripcion = oCCartaPorteMercancia.Descripcion
                                .S_DescripEmbalaje = oCCartaPorteMercancia.DescripcionEmbalaje
                                .S_Embalaje = oCCartaPorteMercancia.Embalaje
                                .S_FraccionArancelaria = oCCartaPorteMercancia.FraccionArancelaria
                                ' Both values are parsed, but the flag is True only for hazardous
                                ' goods, so "No" is never serialized. On import the missing flag
                                ' makes CreateCCPByEDIXMLFile ask the DAL for the hazard status of
                                ' S_BienesTransp.
                                .S_MaterialPeligroso = If(oCCartaPorteMercancia.MaterialPeligroso, System.Enum.Parse(GetType(EDICartaPorteRutaMercanciaS_MaterialPeligroso), "Sí"), System.Enum.Parse(GetType(EDICartaPorteRutaMercanciaS_MaterialPeligroso), "No"))
                                .S_MaterialPeligrosoSpecified = If(oCCartaPorteMercancia.MaterialPeligroso, True, False)
                                ' Moneda, when given, must hold a Cat_Moneda name; an unknown code throws.
                                .S_Moneda = If(String.IsNullOrEmpty(oCCartaPorteMercancia.Moneda), Nothing, System.Enum.Parse(GetType(Cat_Moneda), oCCartaPorteMercancia.Moneda))
                                .S_MonedaSpecified = If(Not String.IsNullOrEmpty(oCCartaPorteMercancia.Moneda), True, False)
                                .S_Unidad = If(Not String.IsNullOrEmpty(oCCartaPorteMercancia.Unidad), oCCartaPorteMercancia.Unidad, Nothing)
                                ' A UUID shorter than 10 characters is treated as absent and left
                                ' Nothing, so only values of at least that length are exported.
                                .S_UUIDComercioExt = If(String.IsNullOrEmpty(oCCartaPorteMercancia.UUIDComercioExterior), Nothing, If(oCCartaPorteMercancia.UUIDComercioExterior.Length >= 10, oCCartaPorteMercancia.UUIDComercioExterior, Nothing))
                                ' Zero or negative values become 0, so the value written is never
                                ' negative.
                                .S_ValorMercancia = If(oCCartaPorteMercancia.ValorMercancia > 0, oCCartaPorteMercancia.ValorMercancia, 0)
                                .S_ValorMercanciaSpecified = If(String.IsNullOrEmpty(oCCartaPorteMercancia.ValorMercancia), False, True)
                                ' The unit parsed from Dimensiones is written only when it holds
                                ' at least one letter.
                                .UnidadDimension = If(String.IsNullOrEmpty(sUnidadMedida), Nothing, sUnidadMedida)
                                .S_PesoEnKg = If(oCCartaPorteMercancia.PesoEnKg > 0, oCCartaPorteMercancia.PesoEnKg, 0)
                                ' SECCIÓN DE TRANSPORTE MARITIMO
                                If oComplemento.Transporte.TransporteMaritimo IsNot Nothing Then
                                    .S_NumPiezas = If(oCCartaPorteMercancia.DetalleMercancia.NumPiezas > 0, oCCartaPorteMercancia.DetalleMercancia.NumPiezas, 0)
                                    .S_NumPiezasSpecified = If(String.IsNullOrEmpty(oCCartaPorteMercancia.DetalleMercancia.NumPiezas), False, True)
                                    .S_PesoBruto = If(oCCartaPorteMercancia.DetalleMercancia.PesoBruto > 0, oCCartaPorteMercancia.DetalleMercancia.PesoBruto, 0)
                                    .S_PesoBrutoSpecified = If(String.IsNullOrEmpty(oCCartaPorteMercancia.DetalleMercancia.PesoBruto), False, True)
                                    .S_PesoNeto = If(oCCartaPorteMercancia.DetalleMercancia.PesoNeto > 0, oCCartaPorteMercancia.DetalleMercancia.PesoNeto, 0)
                                    .S_PesoNetoSpecified = If(String.IsNullOrEmpty(oCCartaPorteMercancia.DetalleMercancia.PesoNeto), False, True)
                                    .S_PesoTara = If(oCCartaPorteMercancia.DetalleMercancia.PesoTara > 0, oCCartaPorteMercancia.DetalleMercancia.PesoTara, 0)
                                    .S_PesoTaraSpecified = If(String.IsNullOrEmpty(oCCartaPorteMercancia.DetalleMercancia.PesoTara), False, True)
                                    .S_UnidadPeso = If(Not String.IsNullOrEmpty(oCCartaPorteMercancia.DetalleMercancia.UnidadPeso), oCCartaPorteMercancia.DetalleMercancia.UnidadPeso, Nothing)
                                End If
                            End With

                            ' Built per goods item: for each origin, one pickup entry followed by
                            ' one delivery entry for each destination.
                            Dim oEDImercUbic As List(Of EDICartaPorte30.EDICartaPorteRutaMercanciaMercanciaUbicacion) =
                                New List(Of EDICartaPorte30.EDICartaPorteRutaMercanciaMercanciaUbicacion)

                            Dim ocpEDImercanciaUbic As New EDICartaPorte30.EDICartaPorteRutaMercanciaMercanciaUbicacion

                            ' The quantity not named by any CantidadesTransportadas row. For
                            ' Cantidad 100 with rows of 30 and 20, 50 is left over for the
                            ' fallback below.
                            Dim iCantidadTotal As Decimal = oCCartaPorteMercancia.Cantidad - oCCartaPorteMercancia.CantidadesTransportadas.Sum(Function(c) c.CantidadTransporta)

                            Dim iCantidad As Decimal

                            For Each item As KeyValuePair(Of String, String) In listEDIorigenSec

                                ocpEDImercanciaUbic = New EDICartaPorte30.EDICartaPorteRutaMercanciaMercanciaUbicacion
                                ocpEDImercanciaUbic.CantiadAEntregar = 0
                                ocpEDImercanciaUbic.CantiadAEntregarSpecified = False
                                ' Each origin is given the full Cantidad to collect, under that
                                ' origin's sequence number.
                                ocpEDImercanciaUbic.CantidadARecoger = oCCartaPorteMercancia.Cantidad
                                ocpEDImercanciaUbic.CantidadARecogerSpecified = True
                                ocpEDImercanciaUbic.Secuencia = item.Value
                                oEDImercUbic.Add(ocpEDImercanciaUbic)

                                For Each itemDestinoSec As KeyValuePair(Of String, String) In listEDIdestinoSec
                                    ' Returns 0 when no CantidadesTransportadas row matches this
                                    ' origin/destination pair; that destination takes what no row
                                    ' names (iCantidadTotal), and the destinations after it nothing.
                                    iCantidad = (From s In oCCartaPorteMercancia.CantidadesTransportadas Where s.IDDestino = itemDestinoSec.Key And item.Key = s.IDOrigen Select s.CantidadTransporta).ElementAtOrDefault(0)
                                    ' Worked case: Cantidad 100, one origin, destination B with a
                                    ' row of 60 and destination C with none. The remainder is 40,
                                    ' B gets 60, C gets the 40, and the remainder drops to 0 for
                                    ' any later destination.
                                    If iCantidad = 0 Then iCantidad = iCantidadTotal : iCantidadTotal = 0
                                    ocpEDImercanciaUbic = New EDICartaPorte30.EDICartaPorteRutaMercanciaMercanciaUbicacion
                                    With ocpEDImercanciaUbic
                                        ' Reached with iCantidad 0 only when no row matched and
                                        ' the remainder was already used up; the delivery is then
                                        ' 0 and its flag below is False.
                                        If iCantidad = 0 Then
                                            .CantiadAEntregar = iCantidadTotal
                                        Else
                                            .CantiadAEntregar = iCantidad
                                        End If

                                        ' A delivery is written only when a positive quantity was
                                        ' chosen, so destinations with nothing to deliver appear
                                        ' only as sequence numbers.
                                        .CantiadAEntregarSpecified = If(iCantidad > 0 OrElse iCantidadTotal > 0, True, False)
                                        .CantidadARecoger = 0
                                        .CantidadARecogerSpecified = False
                                        .Secuencia = itemDestinoSec.Value
                                    End With

                                    oEDImercUbic.Add(ocpEDImercanciaUbic)
                                Next

                            Next

                            ' Each goods item gets one series/lot holder that carries only the
                            ' first pedimento number; quantities stay at 0 and are not written.
                            Dim ocpEDIRutaMercanciaUbicaSerieLote = New EDICartaPorte30.EDICartaPorteRutaMercanciaMercanciaUbicacionSeriesLotes

                            With ocpEDIRutaMercanciaUbicaSerieLote
                                .SerieLote = Nothing
                                If oCCartaPorteMercancia?.Pedimentos IsNot Nothing Then
                                    .S_Pedimento = oCCartaPorteMercancia.Pedimentos(0).Pedimento
                                End If
                                .CantidadAEntregar = 0
                                .CantidadAEntregarSpecified = False
                                .CantidadARecoger = 0
                                .CantidadARecogerSpecified = False
                            End With

                            ListaEDImercancias.Add(ocpEDImercancia)
                            ListEDImercanciaLotes.Add(ocpEDIRutaMercanciaUbicaSerieLote)

                            ' The array is rebuilt from the growing list on every pass. Earlier
                            ' items keep their MercanciaUbicacion because the list holds the same
                            ' objects, so only index i needs setting now.
                            ocpEDI.Ruta.Mercancias = ListaEDImercancias.ToArray()
                            ocpEDI.Ruta.Mercancias(i).MercanciaUbicacion = oEDImercUbic.ToArray()
                            If ocpEDIRutaMercanciaUbicaSerieLote.S_Pedimento IsNot Nothing AndAlso oEDImercUbic.Count > 0 Then
                                ' The lot is attached only to the first location entry, which is
                                ' the first origin's pickup, and only when a pedimento exists.
                                ocpEDI.Ruta.Mercancias(i).MercanciaUbicacion(0).SeriesLotes = New EDICartaPorte30.EDICartaPorteRutaMercanciaMercanciaUbicacionSeriesLotes() {ocpEDIRutaMercanciaUbicaSerieLote}
                            End If

                            i = i + 1
                        Next
                    End If
                End If


                '------------SECCIÓN TRAMO UNIDAD VEHICULO-------------

                Dim ListRutaTramoUnidadVehic As New List(Of EDICartaPorte30.EDICartaPorteRutaTramoUnidadVehiculo)
                Dim ocpEDIRutaTramoUnidadVehic As New EDICartaPorte30.EDICartaPorteRutaTramoUnidadVehiculo

                With ocpEDIRutaTramoUnidadVehic
                    ' Looks up the sequence numbers of the chosen destination and origin. When an
                    ' id is not in the list, ElementAtOrDefault gives Nothing.
                    .SecuenciaDestino = (From s In listEDIdestinoSec Where s.Key = destino.IDUbicacion Select s.Value).ElementAtOrDefault(0)
                    .SecuenciaOrigen = (From s In listEDIorigenSec Where s.Key = origen.IDUbicacion Select s.Value).ElementAtOrDefault(0)
                    ' FiguraCveTransporte is copied unless it is empty or equals "05"; in those
                    ' cases the key is left Nothing.
                    .S_CvesTransporte = If(Not String.IsNullOrEmpty(oComplemento.FiguraCveTransporte) AndAlso
                                         Not oComplemento.FiguraCveTransporte = "05", oComplemento.FiguraCveTransporte, Nothing)

                End With

                ListRutaTramoUnidadVehic.Add(ocpEDIRutaTramoUnidadVehic)
                ocpEDI.Ruta.TramoUnidadVehiculo = ListRutaTramoUnidadVehic.ToArray()

                '  SECCIÓN DE UNIDADES VEHICULOS

                Dim ListEDIRutaUnidadeVehicu As New List(Of EDICartaPorte30.EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculo)
                Dim ocpEDIRutaUnidadeVehiculo As New EDICartaPorte30.EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculo
                ' A single vehicle entry of type Item00 is always written. CreateCCPByEDIXMLFile
                ' maps Item00 back to transport type 1.
                ocpEDIRutaUnidadeVehiculo.Tipo = EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoTipo.Item00
                ocpEDIRutaUnidadeVehiculo.IDUnidadVehiculo = Nothing

                ListEDIRutaUnidadeVehicu.Add(ocpEDIRutaUnidadeVehiculo)
                ocpEDI.Ruta.TramoUnidadVehiculo(0).UnidadesVehiculos = ListEDIRutaUnidadeVehicu.ToArray

                'SECCIÓN DE AUTOTRANSPORTE FEDERAL
                If oComplemento.Transporte?.AutotransporteFederal IsNot Nothing Then
                    Dim ocpEDIRuAutotransFederal As New EDICartaPorte30.EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoAutotransporteFederal
                    Dim oCCPAutoTranspoFederal = oComplemento.Transporte.AutotransporteFederal

                    Dim EDISeguros As New EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoSeguros

                    With ocpEDIRuAutotransFederal
                        ' A model year of zero or less is written as 0.
                        .S_AnioModeloVM = If(oCCPAutoTranspoFederal.AnioModeloVM > 0, oCCPAutoTranspoFederal.AnioModeloVM, 0)

                        .S_ConfigVehicular = oCCPAutoTranspoFederal.ConfigVehicular

                        ' The party is taken from the first owner's first transport part. Each
                        ' nested If returns Nothing as soon as a level is missing.
                        .S_ParteTransporte = If(oComplemento.FiguraTransporte.Propietarios Is Nothing, Nothing,
                            If(oComplemento.FiguraTransporte?.Propietarios(0).PartesTransporte Is Nothing, Nothing,
                            If(oComplemento.FiguraTransporte?.Propietarios(0).PartesTransporte(0)?.ParteTransporte Is Nothing, Nothing, oComplemento.FiguraTransporte?.Propietarios(0)?.PartesTransporte(0)?.ParteTransporte)))

                        ' When the permit type, trimmed and compared without case, equals "TPXX00"
                        ' and no permit number is given, fixed text is written as the number.
                        ' SetMediosTransporte applies the same rule on import.
                        If oCCPAutoTranspoFederal.PermisoSCT.Trim().Equals("TPXX00", StringComparison.OrdinalIgnoreCase) AndAlso String.IsNullOrWhiteSpace(oCCPAutoTranspoFederal.NumPermisoSCT) Then
                            .S_NumPermisoSCT = "Permiso no contemplado en el catálogo"
                        Else
                            .S_NumPermisoSCT = oCCPAutoTranspoFederal.NumPermisoSCT
                        End If

                        .S_PermSCT = oCCPAutoTranspoFederal.PermisoSCT
                        .S_PlacaVM = oCCPAutoTranspoFederal.PlacaVM

                    End With

                    With EDISeguros
                        .S_AseguraCarga = oComplemento.Transporte.AutotransporteFederal.AseguraCarga
                        .S_AseguraMedAmbiente = oComplemento.Transporte.AutotransporteFederal.AseguraMedAmbiente
                        .S_AseguraRespCivil = oComplemento.Transporte.AutotransporteFederal.AseguraRespCivil
                        .S_PolizaCarga = oComplemento.Transporte.AutotransporteFederal.PolizaCarga
                        .S_PolizaMedAmbiente = oComplemento.Transporte.AutotransporteFederal.PolizaMedAmbiente
                        .S_PolizaRespCivil = oComplemento.Transporte.AutotransporteFederal.PolizaRespCivil
                        .S_PrimaSeguro = oComplemento.Transporte.AutotransporteFederal.PrimaSeguro
                        ' The premium is flagged only when positive; the other insurance fields
                        ' are plain strings and are copied as they are.
                        .S_PrimaSeguroSpecified = If(oComplemento.Transporte.AutotransporteFederal.PrimaSeguro > 0, True, False)
                    End With

                    ' ocpEDIRutaTramoUnidadVehic is the same object as TramoUnidadVehiculo(0),
                    ' because the array holds references, so setting it here changes the document.
                    ocpEDIRutaTramoUnidadVehic.UnidadesVehiculos(0).Seguros = EDISeguros
                    ocpEDIRutaTramoUnidadVehic.UnidadesVehiculos(0).AutotransporteFederal = ocpEDIRuAutotransFederal

                End If

                If oComplemento.Transporte?.TransporteMaritimo IsNot Nothing Then
                    Dim oCCPTranspoMaritimo = oComplemento.Transporte.TransporteMaritimo
                    Dim ocpEDISeguros As New EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoSeguros
                    Dim ocpEDITranspoMaritimo As New EDICartaPorte30.EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoTransporteMaritimo
                    With ocpEDITranspoMaritimo
                        ' The vessel data is copied from the maritime entity. Year and beam are
                        ' converted to numbers, and nationality and cargo type must be member
                        ' names of their catalog enums.
                        .S_AnioEmbarcacion = Convert.ToInt32(oCCPTranspoMaritimo.AnioEmbarcacion)
                        .S_AnioEmbarcacionSpecified = If(String.IsNullOrEmpty(oCCPTranspoMaritimo.AnioEmbarcacion), False, True)
                        .S_Calado = oCCPTranspoMaritimo.Calado
                        .S_CaladoSpecified = If(String.IsNullOrEmpty(oCCPTranspoMaritimo.Calado), False, True)
                        .S_Eslora = oCCPTranspoMaritimo.Eslora
                        .S_EsloraSpecified = If(String.IsNullOrEmpty(oCCPTranspoMaritimo.Eslora), False, True)
                        .S_LineaNaviera = oCCPTranspoMaritimo.LineaNaviera
                        .S_Manga = CDec(oCCPTranspoMaritimo.Manga)
                        .S_MangaSpecified = If(String.IsNullOrEmpty(oCCPTranspoMaritimo.Manga), False, True)
                        .S_Matricula = oCCPTranspoMaritimo.Matricula
                        .S_NacionalidadEmbarc = System.Enum.Parse(GetType(Cat_Pais), oCCPTranspoMaritimo.NacionalidadEmbarcacion)
                        .S_NombreAgenteNaviero = oCCPTranspoMaritimo.NombreAgenteNaviero
                        .S_NombreEmbarc = oCCPTranspoMaritimo.NombreEmbarcacion
                        .S_NumAutorizacionNaviero = oCCPTranspoMaritimo.NumAutorizacionNaviero
                        .S_NumCertITC = oCCPTranspoMaritimo.NumeroCertificadoITC
                        .S_NumConocEmbarc = oCCPTranspoMaritimo.NumConocimientoEmbarque
                        .S_NumeroOMI = oCCPTranspoMaritimo.NumeroOMI
                        .S_NumPermisoSCT = oCCPTranspoMaritimo.NumPermisoSCT
                        .S_NumViaje = oCCPTranspoMaritimo.NumViaje
                        ' Unlike the autotransport branch, this reads the first owner's first part
                        ' without null-conditional access, so it needs both collections to exist
                        ' when owners are present.
                        .S_ParteTransporte = If(oComplemento.FiguraTransporte.Propietarios IsNot Nothing AndAlso oComplemento.FiguraTransporte.Propietarios(0).PartesTransporte IsNot Nothing, oComplemento.FiguraTransporte.Propietarios(0).PartesTransporte(0).ParteTransporte, Nothing)
                        .S_PermSCT = oCCPTranspoMaritimo.PermisoSCT
                        .S_TipoCarga = If(Not String.IsNullOrEmpty(oCCPTranspoMaritimo.TipoCarga), System.Enum.Parse(GetType(Cat_ClaveTipoCarga), oCCPTranspoMaritimo.TipoCarga), 0)
                        .S_TipoEmbarcacion = oCCPTranspoMaritimo.TipoEmbarcacion
                        .S_UnidadesDeArqBruto = oCCPTranspoMaritimo.UnidadesArqueoBruto
                    End With

                    ocpEDI.Ruta.TramoUnidadVehiculo(0).UnidadesVehiculos(0).TransporteMaritimo = ocpEDITranspoMaritimo
                End If
                ' All four kinds of figure are flattened into the single vehicle's TipoFigura
                ' array; SetFigurasTransporteEDI gives each kind its numeric code.
                ocpEDI.Ruta.TramoUnidadVehiculo(0).UnidadesVehiculos(0).TipoFigura = SetFigurasTransporteEDI(oComplemento.FiguraTransporte).ToArray

                ' Only the first trailer is exported, inside a single container entry, even when
                ' Remolques holds more than one.
                If oComplemento.Transporte?.AutotransporteFederal?.Remolques?.Count > 0 Then
                    Dim ListEDIContenedorBarcaza As New List(Of EDICartaPorte30.EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcaza)
                    Dim ocpEDIContenedorBarcaza As New EDICartaPorte30.EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcaza

                    With ocpEDIContenedorBarcaza
                        .IDUnidad = Nothing
                        .Tipo = 0
                        .S_ParteTransporte = If(oComplemento.FiguraTransporte?.Propietarios Is Nothing, Nothing,
                        If(oComplemento.FiguraTransporte?.Propietarios(0)?.PartesTransporte Is Nothing, Nothing, oComplemento.FiguraTransporte?.Propietarios(0)?.PartesTransporte(0)?.ParteTransporte))
                    End With

                    ListEDIContenedorBarcaza.Add(ocpEDIContenedorBarcaza)

                    ' The trailer array is set here. The maritime block below assigns
                    ' RemolquesContenedores again, so when both kinds of transport are present the
                    ' maritime array replaces this one.
                    ocpEDI.Ruta.TramoUnidadVehiculo(0).RemolquesContenedores = ListEDIContenedorBarcaza.ToArray()

                    Dim ocpEDIRemolAutoTransportFede As New EDICartaPorte30.EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcazaRemolqueAutoTransporteFederal

                    With ocpEDIRemolAutoTransportFede
                        .S_SubTipoRem = oComplemento.Transporte.AutotransporteFederal.Remolques(0).SubTipoRemolque
                        .S_Placa = oComplemento.Transporte.AutotransporteFederal.Remolques(0).Placa
                    End With

                    ocpEDI.Ruta.TramoUnidadVehiculo(0).RemolquesContenedores(0).RemolqueAutoTransporteFederal = ocpEDIRemolAutoTransportFede

                End If

                If oComplemento.Transporte?.TransporteMaritimo IsNot Nothing Then
                    Dim ocpEDIRemolBarcaMaritimo As New EDICartaPorte30.EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcazaBarcazaMaritimo
                    Dim ListEDIContenedorBarcaza As New List(Of EDICartaPorte30.EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcaza)

                    With ocpEDIRemolBarcaMaritimo
                        .Matricula = Nothing
                        .ContenedorMaritimo = New EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcazaBarcazaMaritimoContenedorMaritimo
                    End With

                    ' A blank container entry is added first, and its BarcazaMaritimo is set after
                    ' the array is assigned. That order works because the array element is the
                    ' same object as the list item.
                    ListEDIContenedorBarcaza.Add(New EDICartaPorte30.EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcaza)
                    ocpEDI.Ruta.TramoUnidadVehiculo(0).RemolquesContenedores = ListEDIContenedorBarcaza.ToArray()

                    With ocpEDIRemolBarcaMaritimo.ContenedorMaritimo
                        ' The container details come only from the first entry of Contenedores, so
                        ' the maritime complement needs at least one container.
                        .S_MatriculaContenedor = oComplemento.Transporte.TransporteMaritimo.Contenedores(0).MatriculaContenedor
                        .S_NumPrecinto = oComplemento.Transporte.TransporteMaritimo.Contenedores(0).NumPrecinto
                        .S_TipoContenedor = oComplemento.Transporte.TransporteMaritimo.Contenedores(0).TipoContenedor
                    End With

                    ocpEDI.Ruta.TramoUnidadVehiculo(0).RemolquesContenedores(0).BarcazaMaritimo = ocpEDIRemolBarcaMaritimo

                End If

                Return ocpEDI
            Catch ex As Exception
                Throw New Exception(String.Format("CreateEDICCPByCCartaPorte: {0}", ex.Message), ex)
            End Try
        End Function

        ''' <summary>
        ''' Parses the XML text and edits every UbicacionParada element by its S_IDUbicacion prefix.
        ''' Origin stops lose the arrival date and the leg distance, and destination stops lose the
        ''' departure date. Blank input returns Nothing.
        ''' </summary>
        Shared Function DeleteXmlAttributes(EDIXML As String) As String
            If Not String.IsNullOrWhiteSpace(EDIXML) Then
                Using mstream = New IO.MemoryStream(Encoding.UTF8.GetBytes(EDIXML))
                    Dim xmlDoc As New XmlDocument()
                    xmlDoc.Load(mstream)

                    Dim itemNodes As XmlNodeList = xmlDoc.GetElementsByTagName("UbicacionParada")
                    For Each item As XmlNode In itemNodes
                        Dim attrS_IDUbicacion As XmlNode = item.Attributes.GetNamedItem("S_IDUbicacion")
                        ' Contains is tested for "OR" first, so an id holding both pairs of
                        ' letters is treated as an origin.
                        If (attrS_IDUbicacion.Value.Contains("OR")) Then
                            item.Attributes.RemoveNamedItem("S_FechaHoraLlegada")
                            item.Attributes.RemoveNamedItem("KMDelTramo")
                        ElseIf (attrS_IDUbicacion.Value.Contains("DE")) Then
                            item.Attributes.RemoveNamedItem("S_FechaHoraSalida")
                        End If
                    Next

                    ' The edited document is returned as text through InnerXml, which
                    ' CreateEDIXMLFile then writes to disk.
                    Return xmlDoc.InnerXml
                End Using
            End If
            Return Nothing
        End Function
        Shared Sub DeleteXmlAttributes(EDIXMLFileInfo As FileInfo)
            ' Rewrites the file in place with the same attribute removal. A path that does not
            ' exist is skipped without error.
            If EDIXMLFileInfo.Exists Then
                Dim EDIXML As String = File.ReadAllText(EDIXMLFileInfo.FullName, Encoding.UTF8)
                EDIXML = DeleteXmlAttributes(EDIXML)
                File.WriteAllText(EDIXMLFileInfo.FullName, EDIXML)
            End If
        End Sub

        ''' <summary>
        ''' Flattens the four figure lists into one TipoFigura list, using code 1 for operators, 2
        ''' for owners, 3 for lessees and 4 for notified parties. SetFigurasTransporteCCP relies on
        ''' these codes to split them again.
        ''' </summary>
        Private Function SetFigurasTransporteEDI(Figura As CLS_ComplementoCartaPorte_Info.CLS_FiguraTransporte_Info) As List(Of EDICartaPorte30.EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoTipoFigura)
            Try
                Dim FiguraTransporte As New List(Of EDICartaPorte30.EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoTipoFigura)
                Dim iguraTransp As EDICartaPorte30.EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoTipoFigura

                ''OPERADORES''
                If Figura.Operadores IsNot Nothing Then

                    For Each oCCPOperador In Figura.Operadores
                        iguraTransp = New EDICartaPorte30.EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoTipoFigura
                        With iguraTransp
                            .S_NombreFigura = oCCPOperador.Nombre
                            .S_NumRegIdTribFigura = oCCPOperador.NumRegIdTrib
                            .S_ResidenciaFiscalFiguraSpecified = False
                            .S_RFCFigura = oCCPOperador.RFC
                            .S_TipoFigura = 1
                            ' Only operators carry a licence number; the other three kinds of
                            ' figure have no equivalent field.
                            .S_NumLicencia = oCCPOperador.NumLicencia
                            ' Residence is written only for foreign figures that have one.
                            If oCCPOperador.Extranjero Then
                                ' The flag is set before the value, and a missing residence leaves
                                ' it False, so the 0 value is never written.
                                .S_ResidenciaFiscalFiguraSpecified = Not String.IsNullOrEmpty(oCCPOperador.ResidenciaFiscal)
                                .S_ResidenciaFiscalFigura = If(String.IsNullOrEmpty(oCCPOperador.ResidenciaFiscal), 0, [Enum].Parse(GetType(Cat_Pais), oCCPOperador.ResidenciaFiscal))
                            End If
                        End With

                        'Domicilio
                        Dim Domicilio = oCCPOperador.Domicilio
                        ' A figure with no domicile gets no DatoContacto element. DatosDomicilio
                        ' with IsEDI True returns the EDI Domicilio type.
                        iguraTransp.DatoContacto = If(Domicilio IsNot Nothing, DatosDomicilio("", "", Domicilio.Calle, Domicilio.CodigoPostal, Domicilio.Colonia, Domicilio.Estado, Domicilio.Localidad, Domicilio.Municipio, Domicilio.NumeroExterior, Domicilio.NumeroInterior, Domicilio.Pais, Domicilio.Referencia, "", True), Nothing)

                        FiguraTransporte.Add(iguraTransp)

                    Next
                End If

                ''PROPIETARIOS''
                If Figura.Propietarios IsNot Nothing Then
                    For Each oCCPPropietario In Figura.Propietarios
                        iguraTransp = New EDICartaPorte30.EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoTipoFigura
                        With iguraTransp
                            .S_NombreFigura = oCCPPropietario.Nombre
                            .S_NumRegIdTribFigura = oCCPPropietario.NumRegIdTrib
                            .S_ResidenciaFiscalFiguraSpecified = False
                            .S_RFCFigura = oCCPPropietario.RFC
                            .S_TipoFigura = 2
                            ' Owners, lessees and notified parties follow the same rules as
                            ' operators, differing only in their TipoFigura code.
                            If oCCPPropietario.Extranjero Then
                                .S_ResidenciaFiscalFiguraSpecified = Not String.IsNullOrEmpty(oCCPPropietario.ResidenciaFiscal)
                                .S_ResidenciaFiscalFigura = If(String.IsNullOrEmpty(oCCPPropietario.ResidenciaFiscal), 0, [Enum].Parse(GetType(Cat_Pais), oCCPPropietario.ResidenciaFiscal))
                            End If

                        End With

                        'Domicilio
                        Dim Domicilio = oCCPPropietario.Domicilio
                        iguraTransp.DatoContacto = If(Domicilio IsNot Nothing, DatosDomicilio("", "", Domicilio.Calle, Domicilio.CodigoPostal, Domicilio.Colonia, Domicilio.Estado, Domicilio.Localidad, Domicilio.Municipio, Domicilio.NumeroExterior, Domicilio.NumeroInterior, Domicilio.Pais, Domicilio.Referencia, "", True), Nothing)
                        FiguraTransporte.Add(iguraTransp)

                    Next
                End If

                ''ARRENDATARIOS''
                If Figura.Arrendatarios IsNot Nothing Then
                    For Each oCCPArrendatarios In Figura.Arrendatarios
                        iguraTransp = New EDICartaPorte30.EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoTipoFigura
                        With iguraTransp
                            .S_NombreFigura = oCCPArrendatarios.Nombre
                            .S_NumRegIdTribFigura = oCCPArrendatarios.NumRegIdTrib
                            .S_ResidenciaFiscalFiguraSpecified = False
                            .S_RFCFigura = oCCPArrendatarios.RFC
                            .S_TipoFigura = 3
                            If oCCPArrendatarios.Extranjero Then
                                .S_ResidenciaFiscalFiguraSpecified = Not String.IsNullOrEmpty(oCCPArrendatarios.ResidenciaFiscal)
                                .S_ResidenciaFiscalFigura = If(String.IsNullOrEmpty(oCCPArrendatarios.ResidenciaFiscal), 0, [Enum].Parse(GetType(Cat_Pais), oCCPArrendatarios.ResidenciaFiscal))
                            End If
                        End With

                        'Domicilio
                        Dim Domicilio = oCCPArrendatarios.Domicilio
                        iguraTransp.DatoContacto = If(Domicilio IsNot Nothing, DatosDomicilio("", "", Domicilio.Calle, Domicilio.CodigoPostal, Domicilio.Colonia, Domicilio.Estado, Domicilio.Localidad, Domicilio.Municipio, Domicilio.NumeroExterior, Domicilio.NumeroInterior, Domicilio.Pais, Domicilio.Referencia, "", True), Nothing)
                        FiguraTransporte.Add(iguraTransp)
                    Next
                End If

                'NOTIFICADOS''
                If Figura.Notificados IsNot Nothing Then
                    For Each oCCPNotificados In Figura.Notificados
                        iguraTransp = New EDICartaPorte30.EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoTipoFigura
                        With iguraTransp
                            .S_NombreFigura = oCCPNotificados.Nombre
                            .S_NumRegIdTribFigura = oCCPNotificados.NumRegIdTrib
                            .S_ResidenciaFiscalFiguraSpecified = False
                            .S_RFCFigura = oCCPNotificados.RFC
                            .S_TipoFigura = 4
                            If oCCPNotificados.Extranjero Then
                                .S_ResidenciaFiscalFiguraSpecified = Not String.IsNullOrEmpty(oCCPNotificados.ResidenciaFiscal)
                                .S_ResidenciaFiscalFigura = If(String.IsNullOrEmpty(oCCPNotificados.ResidenciaFiscal), 0, [Enum].Parse(GetType(Cat_Pais), oCCPNotificados.ResidenciaFiscal))
                            End If
                        End With
                        'Domicilio
                        Dim Domicilio = oCCPNotificados.Domicilio
                        iguraTransp.DatoContacto = If(Domicilio IsNot Nothing, DatosDomicilio("", "", Domicilio.Calle, Domicilio.CodigoPostal, Domicilio.Colonia, Domicilio.Estado, Domicilio.Localidad, Domicilio.Municipio, Domicilio.NumeroExterior, Domicilio.NumeroInterior, Domicilio.Pais, Domicilio.Referencia, "", True), Nothing)
                        FiguraTransporte.Add(iguraTransp)
                    Next
                End If

                ' The list keeps the order operators, owners, lessees, notified parties, and
                ' within each kind the entity's own order.
                Return FiguraTransporte
            Catch ex As Exception
                Throw New Exception(String.Format("FiguraTransporte: {0}", ex.Message), ex)
            End Try
        End Function
        ''' <summary>
        ''' Crea un Complemento Carta Porte a partir de un XML del EDI
        ''' </summary>
        ''' <param name="EDICPXMLPath">Ruta del archivo XML</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CreateCCPByEDIXMLFile(EDICPXMLPath As String) As CLS_ComplementoCartaPorte_Info
            Try

                ' The file is loaded with whitespace preserved, then cleaned by applyXMLFormat
                ' before the mapping overload runs.
                Dim EDICPXML = XDocument.Load(EDICPXMLPath, LoadOptions.PreserveWhitespace)
                Dim EDICP = File.ReadAllText(EDICPXMLPath)

                Return Me.CreateCCPByEDIXMLFile(applyXMLFormat(EDICPXML))

            Catch ex As Exception
                Throw New Exception(String.Format("CreateCCPByEDIXMLFile: {0}", ex.Message), ex)
            End Try
        End Function

        ''' <summary>
        ''' Inserta un Complemento Carta PorteEDI a partir de un XML del EDI
        ''' el método devuelve la entity de EDICartaPorte
        ''' </summary>
        ''' <param name="EDICPXMLPath">Ruta del archivo XML</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function InsertCCartaPorteByEDI(EDICPXMLPath As String, operacion_info As CLS_OperacionInfo) As CLS_EDICartaPorte_Info
            Try

                Dim EDICPXML = XDocument.Parse(EDICPXMLPath, LoadOptions.PreserveWhitespace)
                ' Delegates to the XDocument overload, which does the formatting, mapping and
                ' saving.
                Return Me.InsertCCartaPorteByEDI(EDICPXML, operacion_info)

            Catch ex As Exception
                Throw New Exception(String.Format("InsertCCartaPorteByEDI: {0}", ex.Message), ex)
            End Try
        End Function

        ''' <summary>
        ''' Inserta el Complemento Carta PorteEDI a partir de un XML del EDI
        ''' el método devuelve la entity de EDICartaPorte
        ''' </summary>
        ''' <param name="EDICPXML">Representación Xml del carta porte</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function InsertCCartaPorteByEDI(ByVal EDICPXML As XDocument, operacion_info As CLS_OperacionInfo) As CLS_EDICartaPorte_Info
            Try

                ' Cleaned once and shared by both mappings, so the complement and the header row
                ' see the same trimmed, stripped attributes.
                Dim EDICP = Me.applyXMLFormat(EDICPXML)
                Dim ccp_info As CLS_ComplementoCartaPorte_Info = Me.CreateCCPByEDIXMLFile(EDICP)
                Dim ccp_edi_info As CLS_EDICartaPorte_Info = Me.SetDataEntityEDICartaPorte(EDICP)

                ' The complement and the header entity are saved in one DAL call. If the mapped
                ' complement is Nothing, SaveComplementoCartaPorte returns 0 without touching the
                ' database.
                Dim id_cp As Integer = Me.SaveComplementoCartaPorte(ccp_info, ccp_edi_info, operacion_info)
                ' The new complement id is written back as text, so callers get the header entity
                ' linked to the saved complement.
                ccp_edi_info.CartaPorteId = CStr(id_cp)
                Return ccp_edi_info

            Catch ex As Exception
                Throw New Exception(String.Format("InsertCCartaPorteByEDI: {0}", ex.Message), ex)
            End Try
        End Function

        Public Function applyXMLFormat(xdoc As XDocument) As XDocument
            Try

                ' Works on a copy made by re-parsing the text, so the caller's document stays
                ' unchanged. Attribute counts come from the original and edits go to the copy,
                ' which starts with the same attributes in the same order.
                Dim xdoctemp = System.Xml.Linq.XDocument.Parse(xdoc.ToString())

                ' Collects every attribute name in the document. Each distinct name is then
                ' processed once, across all elements that carry it.
                Dim Att = xdoc.Descendants().Attributes().Select(Function(t) t.Name)

                For Each item In Att.Distinct
                    Dim iniatributos As XAttribute() = xdoc.Descendants().Attributes(item.LocalName).ToArray()
                    ' A name that occurs only once is handled directly: an empty value removes the
                    ' attribute, and any other value is trimmed and cleaned.
                    If iniatributos.Count = 1 AndAlso String.IsNullOrEmpty(xdoctemp.Descendants().Attributes(item.LocalName)(0).Value) Then
                        xdoctemp.Descendants().Attributes(item.LocalName)(0).Remove()
                    ElseIf iniatributos.Count = 1 AndAlso Not String.IsNullOrEmpty(xdoctemp.Descendants().Attributes(item.LocalName)(0).Value) Then
                        Dim InerValue As String = xdoctemp.Descendants().Attributes(item.LocalName)(0).Value.Trim()
                        ' Removes each of the characters $ ? ' * { } + | @ # ¡ ¿ ! ¨ ´ and the
                        ' double quote, so "  A#B!  " becomes "AB" after the trim.
                        InerValue = System.Text.RegularExpressions.Regex.Replace(InerValue, "[$?'*{}+|@#¡¿!?¨´""]", "", System.Text.RegularExpressions.RegexOptions.None)
                        xdoctemp.Descendants().Attributes(item.LocalName)(0).SetValue(InerValue)
                    End If

                    If iniatributos.Count > 1 Then
                        ' Removing an attribute shrinks the live query over xdoctemp, so indice
                        ' moves the position back by one per removal. With values "", "a", "":
                        ' pass 1 removes position 0, pass 2 cleans "a" at 0, and pass 3 removes
                        ' the last at position 1.
                        Dim indice As Integer = 1
                        For index = 1 To iniatributos.Count
                            If String.IsNullOrEmpty(xdoctemp.Descendants().Attributes(item.LocalName)(index - indice).Value) Then
                                xdoctemp.Descendants().Attributes(item.LocalName)(index - indice).Remove()
                                indice = indice + 1
                            ElseIf Not String.IsNullOrEmpty(xdoctemp.Descendants().Attributes(item.LocalName)(index - indice).Value) Then
                                Dim InerValue As String = xdoctemp.Descendants().Attributes(item.LocalName)(index - indice).Value.Trim()
                                InerValue = System.Text.RegularExpressions.Regex.Replace(InerValue, "[$?'*{}+|@#¡¿!?¨´""]", "", System.Text.RegularExpressions.RegexOptions.None)
                                xdoctemp.Descendants().Attributes(item.LocalName)(index - indice).SetValue(InerValue)
                            End If
                        Next

                    End If

                Next

                Return xdoctemp
            Catch ex As Exception
                Throw New Exception(String.Format("applyXMLFormat: {0}", ex.Message), ex)
            End Try
        End Function

        ''' <summary>
        ''' Crea un Complemento Carta Porte a partir de un XML del EDI
        ''' </summary>
        ''' <param name="EDICPXML">Representación Xml del carta porte</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CreateCCPByEDIXMLFile(EDICPXML As XDocument) As CLS_ComplementoCartaPorte_Info
            Try

                ' Deserializes into the EDI object model; a document that gives Nothing produces a
                ' Nothing complement.
                Dim ocp As EDICartaPorteCore.EDICartaPorte30.EDICartaPorte = EDICartaPorteCore.Funciones.FuncionesEDICP.Deserialize(EDICPXML)

                Dim ccp_info As New CartaPorteCore.EntityObjects.CLS_ComplementoCartaPorte_Info
                ' Used only below, to look up the hazard status when the XML does not state it.
                Dim oCartaPorte_DAL As New CartaPorteCore.DataLayer.CLS_OperacionCartaPorte_DAL()
                Dim ErroresCP As New List(Of String)
                If ocp Is Nothing Then : Return Nothing : End If


                Dim lsListUbicaciones As List(Of CartaPorteCore.EntityObjects.CLS_CartaPorteUbicacion_Info)
                Dim ccpUbicacion As CartaPorteCore.EntityObjects.CLS_CartaPorteUbicacion_Info
                ' The header totals and goods are mapped only when goods are present; without them
                ' the result carries only stops, figures and transport data.
                If ocp.Ruta.Mercancias IsNot Nothing Then

                    Dim pesoBruto As Double = 0.0
                    Dim pesoNeto As Double = 0.0
                    Dim sPaisOrigenDestino As String = Nothing

                    If ocp.S_TranspInternac = EDICartaPorteS_TranspInternac.Sí Then
                        Dim PaisDestino As String = If(ocp.S_PaisDestinoSpecified, ocp.S_PaisDestino.ToString(), "")
                        Dim PaisOrigen As String = If(ocp.S_PaisOrigenSpecified, ocp.S_PaisOrigen.ToString(), "")
                        ' The destination country is preferred, then the origin country, and
                        ' otherwise an empty string; both are used only for international
                        ' documents.
                        sPaisOrigenDestino = If(Not String.IsNullOrEmpty(PaisDestino), PaisDestino, If(Not String.IsNullOrEmpty(PaisOrigen), PaisOrigen, ""))
                    End If

                    For Each oEDImercPesos In ocp.Ruta.Mercancias
                        ' The gross total is the sum of each item's S_PesoEnKg and the net total
                        ' the sum of S_PesoNeto, so items of 10 kg and 15 kg give a gross total of
                        ' 25.
                        pesoBruto = pesoBruto + Convert.ToDouble(oEDImercPesos.S_PesoEnKg)
                        pesoNeto = pesoNeto + Convert.ToDouble(oEDImercPesos.S_PesoNeto)
                    Next
                    ' The header fields are set only when there is at least one leg with at least
                    ' one vehicle, since the transport type is read from the first vehicle.
                    If ocp.Ruta.TramoUnidadVehiculo IsNot Nothing AndAlso ocp.Ruta.TramoUnidadVehiculo.Length > 0 AndAlso
                        ocp.Ruta.TramoUnidadVehiculo(0)?.UnidadesVehiculos IsNot Nothing AndAlso
                        ocp.Ruta.TramoUnidadVehiculo(0)?.UnidadesVehiculos.Length > 0 Then


                        ' A document with goods but no stops yields Nothing for the whole
                        ' complement.
                        If ocp.Ruta.UbicacionParada Is Nothing Then : Return Nothing : End If

                        ' Adds KMDelTramo over stops whose id contains "DE". Origins carry no
                        ' distance after export, so destinations of 120 and 80 km give 200.
                        Dim iTotalkilomentros As Decimal = ocp.Ruta.UbicacionParada.Where(Function(t) t.S_IDUbicacion.Contains("DE")).ToList().Sum(Function(e) e?.KMDelTramo)
                        Dim iNumTotalMercancias As Decimal = CDec(ocp.Ruta.Mercancias?.Count)


                        ' Vehicle type Item00 maps to 1, Item01 to 2 and any other type to 0. This
                        ' is the inverse of the Item00 written by the exporter.
                        Dim sTipoTransporte As eTipoTransporte = If(ocp.Ruta.TramoUnidadVehiculo(0).UnidadesVehiculos(0).Tipo = EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoTipo.Item00, 1, If(ocp.Ruta.TramoUnidadVehiculo(0).UnidadesVehiculos(0).Tipo = EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoTipo.Item01, 2, 0))

                        With ccp_info
                            .IdCCP = ocp.S_IdCCP
                            ' In Visual Basic, converting an enum to String gives its number, so
                            ' type 1 becomes "01" and type 2 becomes "02".
                            .FiguraCveTransporte = "0" + CType(sTipoTransporte, String)
                            .PesoBrutoTotal = pesoBruto
                            .PesoNetoTotal = pesoNeto
                            .TotalDistanciaRecorrida = If(iTotalkilomentros > 0, iTotalkilomentros, 0)
                            .UnidadPeso = "KGM"
                            .PaisOrigenDestino = sPaisOrigenDestino
                            .TipoTransporte = sTipoTransporte
                            .Version = "3.0"
                            .NumTotalMercancias = iNumTotalMercancias
                            If (ocp.S_TranspInternac = EDICartaPorteS_TranspInternac.Sí) Then
                                .TransporteInternacional = True
                                ' Starts at -1 so that a document with neither flag keeps a value
                                ' outside the two known movements. When both flags are set, SALIDA
                                ' is checked last and wins.
                                .EntradaSalidaMercancia = CType(-1, eEntradaSalidaMercancia)
                                If ocp.S_EntradaMercSpecified Then .EntradaSalidaMercancia = eEntradaSalidaMercancia.ENTRADA
                                If ocp.S_SalidaMercSpecified Then .EntradaSalidaMercancia = eEntradaSalidaMercancia.SALIDA
                                ' The entry route is preferred, and the exit route is used only
                                ' when the entry route is empty.
                                .ViaEntradaSalida = If(Not String.IsNullOrEmpty(ocp.S_ViaEntrada), ocp.S_ViaEntrada, ocp.S_ViaSalida)
                            End If
                        End With
                    End If

                    '########  SECCIÓN DE MERCANCIAS ########
                    Dim ListCCPmerUbic As New List(Of CartaPorteCore.EntityObjects.CLS_CartaPorteMercancia_Info.CLS_CantidadTransporta_Info)
                    Dim ListaCCPMercancias As New List(Of CartaPorteCore.EntityObjects.CLS_CartaPorteMercancia_Info)
                    Dim CCPMercancia As CartaPorteCore.EntityObjects.CLS_CartaPorteMercancia_Info
                    ' Created once outside the loop and replaced only for maritime items, so every
                    ' non-maritime item shares this same empty detail object.
                    Dim CCPDetalleMercancia As New CartaPorteCore.EntityObjects.CLS_CartaPorteMercancia_Info.CLS_DetalleMercancia_Info
                    Dim ListCCPPedimentos As New List(Of CartaPorteCore.EntityObjects.CLS_CartaPortePedimento_Info.CLS_Pedimento_Info)

                    For Each oEDImer In ocp.Ruta.Mercancias

                        'PEDIMENTO
                        Dim CCPMercanciaPedimento As New CartaPorteCore.EntityObjects.CLS_CartaPortePedimento_Info.CLS_Pedimento_Info
                        CCPMercancia = New CartaPorteCore.EntityObjects.CLS_CartaPorteMercancia_Info
                        ' TipoTransporte is set only when the header block above ran; otherwise it
                        ' keeps its default and this branch is not taken.
                        If ccp_info.TipoTransporte = eTipoTransporte.TRANSPORTE_MARITIMO Then
                            CCPDetalleMercancia = New CartaPorteCore.EntityObjects.CLS_CartaPorteMercancia_Info.CLS_DetalleMercancia_Info
                            CCPDetalleMercancia.NumPiezas = oEDImer.S_NumPiezas
                            CCPDetalleMercancia.PesoBruto = oEDImer.S_PesoBruto
                            CCPDetalleMercancia.PesoNeto = oEDImer.S_PesoNeto
                            CCPDetalleMercancia.PesoTara = oEDImer.S_PesoTara
                            CCPDetalleMercancia.UnidadPeso = oEDImer.S_UnidadPeso
                        End If

                        ' Any goods item without location entries makes the whole complement
                        ' Nothing, discarding what was mapped before it.
                        If oEDImer.MercanciaUbicacion Is Nothing Then : Return Nothing : End If

                        For Each mercanUbicac In oEDImer.MercanciaUbicacion

                            ' Collects every pedimento from every location's series/lot list of
                            ' this item into one list.
                            If mercanUbicac.SeriesLotes IsNot Nothing Then
                                For Each serieLote In mercanUbicac.SeriesLotes
                                    CCPMercanciaPedimento = New CartaPorteCore.EntityObjects.CLS_CartaPortePedimento_Info.CLS_Pedimento_Info
                                    CCPMercanciaPedimento.Pedimento = serieLote.S_Pedimento
                                    ListCCPPedimentos.Add(CCPMercanciaPedimento)
                                Next
                            End If

                        Next

                        Dim CantidadMercanc As Integer = 0
                        If Not oEDImer.MercanciaUbicacion Is Nothing Then

                            Dim bandera As Integer = 0

                            ' The first entry with a positive pickup is taken as this item's
                            ' origin. Every delivery below is attributed to that one origin stop,
                            ' found by matching Secuencia.
                            Dim mercUbicacionRecogerRecogerNeta As EDICartaPorteCore.EDICartaPorte30.EDICartaPorteRutaMercanciaMercanciaUbicacion =
                                Array.Find(oEDImer.MercanciaUbicacion, Function(x) x.CantidadARecoger > 0)
                            Dim Destinos As EDICartaPorteCore.EDICartaPorte30.EDICartaPorteRutaUbicacionParada = Array.Find(ocp.Ruta.UbicacionParada, Function(x) x.Secuencia = mercUbicacionRecogerRecogerNeta.Secuencia)


                            For Each mercUbic In oEDImer.MercanciaUbicacion

                                ' bandera sums the delivered quantities and CantidadMercanc the
                                ' picked-up quantities. A pickup of 100 with deliveries of 60 and
                                ' 40 passes, while 60 and 30 throws below.
                                bandera += mercUbic.CantiadAEntregar
                                CantidadMercanc += mercUbic.CantidadARecoger

                                ' Only positive, flagged deliveries become CantidadTransporta
                                ' rows. The destination and origin ids have the "DE" and "OR" text
                                ' removed, which gives back the stored location id.
                                If mercUbic.CantiadAEntregarSpecified AndAlso Not mercUbic.CantiadAEntregar <= 0 Then
                                    Dim DestinoCarga As EDICartaPorteCore.EDICartaPorte30.EDICartaPorteRutaUbicacionParada = Array.Find(ocp.Ruta.UbicacionParada, Function(s) s.Secuencia = mercUbic.Secuencia)
                                    Dim oCantidadTransporta As New CartaPorteCore.EntityObjects.CLS_CartaPorteMercancia_Info.CLS_CantidadTransporta_Info
                                    oCantidadTransporta.CantidadTransporta = mercUbic.CantiadAEntregar
                                    oCantidadTransporta.CveTransporte = ""
                                    oCantidadTransporta.IDDestino = DestinoCarga.S_IDUbicacion.Replace("DE", "")
                                    oCantidadTransporta.IDOrigen = Destinos.S_IDUbicacion.Replace("OR", "")
                                    ListCCPmerUbic.Add(oCantidadTransporta)

                                End If
                            Next

                            If bandera <> CantidadMercanc Then
                                Throw New Exception("Total de mercancias es menor a la cantidad a entregar.")
                            End If

                        End If

                        With CCPMercancia
                            .BienesTransportados = oEDImer.S_BienesTransp
                            ' The stored quantity is the total picked up, taken from the sum
                            ' above, not a separate field.
                            .Cantidad = CantidadMercanc
                            .CantidadesTransportadas = ListCCPmerUbic
                            .ClaveSTCC = oEDImer.S_ClaveSTCC
                            .Clave = oEDImer.CodigoEAN
                            .ClaveUnidad = oEDImer.S_ClaveUnidad
                            ' An explicit hazard flag in the XML wins. Otherwise the DAL is asked
                            ' by S_BienesTransp, and any status other than SI counts as not
                            ' hazardous.
                            If oEDImer.S_MaterialPeligrosoSpecified Then
                                .MaterialPeligroso = If(oEDImer.S_MaterialPeligroso = EDICartaPorteRutaMercanciaS_MaterialPeligroso.Sí, True, False)
                            Else

                                Select Case oCartaPorte_DAL.GetEstatusMaterialPeligroso(oEDImer.S_BienesTransp)
                                    Case eEstatusPeligroso.NO
                                        .MaterialPeligroso = False
                                    Case eEstatusPeligroso.SI
                                        .MaterialPeligroso = True
                                    Case Else
                                        .MaterialPeligroso = False
                                End Select
                            End If
                            .CveMaterialPeligroso = oEDImer.S_CveMaterialPeligroso
                            .Descripcion = oEDImer.S_Descripcion
                            .DescripcionEmbalaje = oEDImer.S_DescripEmbalaje
                            .Embalaje = oEDImer.S_Embalaje
                            .FraccionArancelaria = oEDImer.S_FraccionArancelaria
                            .PesoEnKg = oEDImer.S_PesoEnKg
                            .Unidad = oEDImer.S_Unidad
                            .UUIDComercioExterior = oEDImer.S_UUIDComercioExt
                            .ValorMercancia = oEDImer.S_ValorMercancia
                            .DetalleMercancia = CCPDetalleMercancia
                            .Pedimentos = ListCCPPedimentos
                            If oEDImer.S_MonedaSpecified Then
                                ' The currency is stored as the Cat_Moneda member name, which the
                                ' exporter parses back with Enum.Parse.
                                .Moneda = oEDImer.S_Moneda.ToString()
                            End If
                        End With

                        ' Fresh lists are created because the previous ones now belong to the item
                        ' just stored; reusing them would merge quantities and pedimentos across
                        ' items.
                        ListCCPmerUbic = New List(Of CartaPorteCore.EntityObjects.CLS_CartaPorteMercancia_Info.CLS_CantidadTransporta_Info)
                        ListCCPPedimentos = New List(Of CartaPorteCore.EntityObjects.CLS_CartaPortePedimento_Info.CLS_Pedimento_Info)
                        ListaCCPMercancias.Add(CCPMercancia)
                    Next
                    ccp_info.Mercancias = ListaCCPMercancias
                End If

                lsListUbicaciones = New List(Of CartaPorteCore.EntityObjects.CLS_CartaPorteUbicacion_Info)

                '##########  SECCIÓN DE DESTINOS Y ORIGENES ##########
                If ocp.Ruta.UbicacionParada IsNot Nothing Then

                    For Each oEDIubi In ocp.Ruta.UbicacionParada
                        ccpUbicacion = New CartaPorteCore.EntityObjects.CLS_CartaPorteUbicacion_Info

                        ' The stop type comes from the id prefix: 2 when the id contains "DE", 1
                        ' when it contains "OR", and 0 otherwise.
                        Dim TipoUbicacion As eTipoUbicacion = If(oEDIubi.S_IDUbicacion.Contains("DE"), 2, If(oEDIubi.S_IDUbicacion.Contains("OR"), 1, 0))
                        Dim DatoContacto As EDICartaPorteCore.EDICartaPorte30.Domicilio = Nothing
                        ' The 2-character prefix is stripped only from 8-character ids, so
                        ' "DE000123" gives "000123", while any other length gives an empty id.
                        Dim S_IDUbic As String = If(Not String.IsNullOrEmpty(oEDIubi.S_IDUbicacion) And oEDIubi.S_IDUbicacion.Length = 8, oEDIubi.S_IDUbicacion.Remove(0, 2), "")
                        ' Runs after the type and id are derived, because it can overwrite
                        ' S_IDUbicacion and the other fields of this stop from the stored location
                        ' catalog.
                        AutocompleteUbicacion(oEDIubi, S_IDUbic)

                        If Not oEDIubi.DatoContacto Is Nothing Then
                            DatoContacto = oEDIubi.DatoContacto
                        End If

                        With ccpUbicacion
                            .IDUbicacion = S_IDUbic
                            .DistanciaRecorrida = oEDIubi.KMDelTramo
                            ' IsEDI False makes DatosDomicilio return a CLS_Domicilio_Info, which
                            ' drops contact, mail and phone. The country is turned back into its
                            ' Cat_Pais member name.
                            .Domicilio = If(DatoContacto IsNot Nothing, DatosDomicilio(DatoContacto.Contacto, DatoContacto.ECorreo, DatoContacto.S_Calle, DatoContacto.S_CodigoPostal, DatoContacto.S_Colonia, DatoContacto.S_Estado, DatoContacto.S_Localidad, DatoContacto.S_Municipio, DatoContacto.S_NumeroExterior, DatoContacto.S_NumeroInterior, [Enum].GetName(GetType(Cat_Pais), oEDIubi.DatoContacto.S_Pais).ToString(), DatoContacto.S_Referencia, DatoContacto.Telefono, False), Nothing)
                            ' The exporter leaves the unused date as New Date(), so a default
                            ' departure means this is a destination and its arrival time is used.
                            .FechaHora = If(oEDIubi.S_FechaHoraSalida.Equals(New Date()), oEDIubi.S_FechaHoraLlegada, oEDIubi.S_FechaHoraSalida)
                            .Intermedio = False
                            .NavegacionTrafico = If(Not String.IsNullOrEmpty(oEDIubi.S_NavegacionTrafico), CType(oEDIubi.S_NavegacionTrafico, eNavegacionTrafico), 0)
                            .Nombre = oEDIubi.S_NombreDestinatario
                            .NombreEstacion = oEDIubi.S_NombreEstacion
                            .NumEstacion = oEDIubi.S_NumEstacion
                            .RFC = oEDIubi.S_RFCDestinatario
                            .TipoEstacion = oEDIubi.S_TipoEstacion
                            .TipoUbicacion = TipoUbicacion
                            .Extranjero = False

                            ' The foreign tax data is kept only when the recipient RFC equals the
                            ' fixed value compared here. The residence is kept only when both the
                            ' tax id and the residence are present.
                            If oEDIubi.S_RFCDestinatario IsNot Nothing AndAlso oEDIubi.S_RFCDestinatario.Equals("XEXX010101000") Then
                                .NumRegIdTrib = oEDIubi.S_NumRegIdTrib
                                .ResidenciaFiscal = If(Not String.IsNullOrWhiteSpace(oEDIubi.S_NumRegIdTrib) AndAlso Not String.IsNullOrWhiteSpace(oEDIubi.S_ResidenciaFiscal), [Enum].GetName(GetType(EDICartaPorteCore.EDICartaPorte30.Cat_Pais), oEDIubi.S_ResidenciaFiscal), Nothing)
                                .Extranjero = True
                            End If

                        End With

                        lsListUbicaciones.Add(ccpUbicacion)

                    Next

                    ccp_info.Ubicaciones = lsListUbicaciones
                End If

                ' Figures and transport means are rebuilt from the leg array even when goods were
                ' absent; both helpers return Nothing when there are no legs.
                ccp_info.FiguraTransporte = SetFigurasTransporteCCP(ocp.Ruta.TramoUnidadVehiculo)
                ccp_info.Transporte = SetMediosTransporte(ocp.Ruta.TramoUnidadVehiculo)

                Return ccp_info
            Catch ex As Exception
                Throw New Exception(String.Format("CreateCCPByEDIXMLFile: {0}", ex.Message), ex)
            End Try

        End Function

        ''' <summary>
        ''' Fills an imported stop from the stored location with the given id, but only when the
        ''' stop has no recipient RFC. Stops that carry their own RFC are used as they arrive.
        ''' </summary>
        Private Sub AutocompleteUbicacion(Ubicacion As EDICartaPorte30.EDICartaPorteRutaUbicacionParada, IdUbicacion As String)
            Try
                If String.IsNullOrWhiteSpace(Ubicacion.S_RFCDestinatario) Then
                    Dim ubicBAL As New CLS_eUbicacion_BAL
                    Dim ubicEntity = ubicBAL.GetEntityObject(IdUbicacion)

                    If ubicEntity IsNot Nothing Then
                        With Ubicacion
                            ' The stop's id is replaced with the catalog id, which has no "OR" or
                            ' "DE" prefix; the caller has already derived the type and id, so
                            ' those are not affected.
                            .S_IDUbicacion = ubicEntity.IDUbicacion
                            .S_NombreDestinatario = ubicEntity.Nombre
                            .DatoContacto = New EDICartaPorteCore.EDICartaPorte30.Domicilio
                            With .DatoContacto
                                .S_Calle = ubicEntity.Domicilio.Calle
                                .S_CodigoPostal = ubicEntity.Domicilio.CodigoPostal
                                .S_Colonia = ubicEntity.Domicilio.Colonia
                                .S_Estado = ubicEntity.Domicilio.Estado
                                .S_Localidad = ubicEntity.Domicilio.Localidad
                                .S_Municipio = ubicEntity.Domicilio.Municipio
                                .S_NumeroExterior = ubicEntity.Domicilio.NumeroExterior
                                .S_NumeroInterior = ubicEntity.Domicilio.NumeroInterior
                                ' Parsed ignoring case, unlike the other country parses in this
                                ' file, so a stored country code in any letter case is accepted.
                                .S_Pais = System.Enum.Parse(GetType(Cat_Pais), ubicEntity.Domicilio.Pais, True)
                                .S_Referencia = ubicEntity.Domicilio.Referencia
                            End With
                            .S_NavegacionTrafico = ubicEntity.NavegacionTrafico
                            .S_NombreEstacion = ubicEntity.NombreEstacion
                            .S_NumEstacion = ubicEntity.NumEstacion
                            .S_RFCDestinatario = ubicEntity.RFC
                            .S_TipoEstacion = ubicEntity.TipoEstacion

                            ' Foreign tax data is copied only for locations marked Extranjero, and
                            ' the residence only when both the tax id and the residence exist;
                            ' otherwise it is 0.
                            If ubicEntity.Extranjero Then
                                .S_NumRegIdTrib = ubicEntity.NumRegIdTrib
                                .S_ResidenciaFiscal = If(Not String.IsNullOrWhiteSpace(ubicEntity.NumRegIdTrib) AndAlso Not String.IsNullOrWhiteSpace(ubicEntity.ResidenciaFiscal), [Enum].Parse(GetType(EDICartaPorteCore.EDICartaPorte30.Cat_Pais), ubicEntity.ResidenciaFiscal), 0)
                            End If
                        End With

                    End If
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("AutocompleteUbicacion: {0}", ex.Message), ex)
            End Try
        End Sub

        Private Function SetDataEntityEDICartaPorte(FileName As String) As CLS_EDICartaPorte_Info
            ' Loads the file and uses the same mapping as the XDocument overload.
            Dim EDICPXML As XDocument = XDocument.Load(FileName)
            Return Me.SetDataEntityEDICartaPorte(EDICPXML)
        End Function

        ''' <summary>
        ''' Maps the EDI header onto the entity stored in the EDICartaPorte table. Returns Nothing
        ''' when deserialization gives Nothing.
        ''' </summary>
        Private Function SetDataEntityEDICartaPorte(EDICPXML As XDocument) As CLS_EDICartaPorte_Info
            Dim CartaPorteCCP As CLS_EDICartaPorte_Info = New CLS_EDICartaPorte_Info
            Try

                Dim ocp As EDICartaPorteCore.EDICartaPorte30.EDICartaPorte = EDICartaPorteCore.Funciones.FuncionesEDICP.Deserialize(EDICPXML)

                If ocp IsNot Nothing Then

                    ' The whole XML text is kept so the stored row holds the document it was built
                    ' from; the template reserves 9000 characters for it.
                    Dim StringEDICartaPorteXML As String = EDICPXML.ToString()

                    With CartaPorteCCP
                        .Version = ocp.Version
                        .S_IdCCP = ocp.S_IdCCP
                        .IdentificadorUUID = ocp.IdentificadorUUID
                        .S_DescripcionGuiaIdentificacion = ocp.S_DescripGuiaIdentificacion
                        .S_PesoGuiaIdentificacion = ocp.S_PesoGuiaIdentificacion
                        .Instruccion = ocp.Instruccion
                        .S_RFCRemitente = ocp.S_RFCRemitente
                        .RFCContratante = ocp.RFCContratante
                        .RFCPagador = ocp.RFCPagador
                        .IDRemitente = ocp.IDRemitente
                        .IDContratante = ocp.IDContratante
                        .IDPagador = ocp.IDPagador
                        .SecuenciaEntradaOSalidaDelPais = ocp.SecuenciaEntradaOSalidaDelPais
                        .S_NombreRemitente = ocp.S_NombreRemitente
                        .S_NumRegIdTrib = ocp.S_NumRegIdTrib
                        ' Enum values are stored as member names, or as an empty string when their
                        ' Specified flag is False.
                        .S_ResidenciaFiscal = If(ocp.S_ResidenciaFiscalSpecified, ocp.S_ResidenciaFiscal.ToString(), "")
                        ' Stored as the Boolean text "True" or "False", which matches the SINO
                        ' field type in the template.
                        .S_TranspInternacional = (ocp.S_TranspInternac = EDICartaPorteS_TranspInternac.Sí).ToString()
                        .S_EntradaMercancia = ocp.S_EntradaMerc
                        .S_SalidaMercancia = ocp.S_SalidaMerc
                        .S_ViaEntrada = ocp.S_ViaEntrada
                        .S_ViaSalida = ocp.S_ViaSalida
                        .S_PaisOrigen = If(ocp.S_PaisOrigenSpecified, ocp.S_PaisOrigen.ToString(), "")
                        .S_PaisDestino = If(ocp.S_PaisDestinoSpecified, ocp.S_PaisDestino.ToString(), "")
                        .EDICPXML = StringEDICartaPorteXML
                    End With
                Else
                    CartaPorteCCP = Nothing
                End If

            Catch ex As Exception
                Throw New Exception(String.Format("SetDataEntityEDICartaPorte: {0}", ex.Message), ex)
            End Try
            Return CartaPorteCCP

        End Function

        ''' <summary>
        ''' Splits the TipoFigura entries of every vehicle back into four lists by their numeric
        ''' code. All four lists exist even when empty, but a Nothing leg array returns Nothing.
        ''' </summary>
        Private Function SetFigurasTransporteCCP(EDICPTramoUnidadVehic As EDICartaPorte30.EDICartaPorteRutaTramoUnidadVehiculo()) As CLS_ComplementoCartaPorte_Info.CLS_FiguraTransporte_Info
            Try

                Dim FiguraTransporte As New CLS_ComplementoCartaPorte_Info.CLS_FiguraTransporte_Info()
                FiguraTransporte.Operadores = New List(Of CLS_CartaPorteOperador_Info)
                FiguraTransporte.Propietarios = New List(Of CLS_CartaPortePropietario_Info)
                FiguraTransporte.Arrendatarios = New List(Of CLS_CartaPorteArrendatario_Info)
                FiguraTransporte.Notificados = New List(Of CLS_CartaPorteNotificado_Info)
                If EDICPTramoUnidadVehic Is Nothing Then : Return Nothing : End If
                Dim ListPartesTransporte As List(Of CLS_TipoFigura_Info.CLS_ParteTransporte_Info)
                ListPartesTransporte = New List(Of CLS_TipoFigura_Info.CLS_ParteTransporte_Info)
                Dim oPartePartesTrans As New CLS_TipoFigura_Info.CLS_ParteTransporte_Info

                ' One transport part with Id 1 is taken from the first vehicle's autotransport
                ' data, or from its maritime data when autotransport has none.
                If EDICPTramoUnidadVehic(0)?.UnidadesVehiculos(0)?.AutotransporteFederal IsNot Nothing AndAlso
                        EDICPTramoUnidadVehic(0)?.UnidadesVehiculos(0)?.AutotransporteFederal?.S_ParteTransporte IsNot Nothing Then

                    oPartePartesTrans.Id = 1
                    oPartePartesTrans.ParteTransporte = EDICPTramoUnidadVehic(0)?.UnidadesVehiculos(0)?.AutotransporteFederal?.S_ParteTransporte
                    ' This single list object is assigned to every owner and lessee below, so all
                    ' of them share the same PartesTransporte instance.
                    ListPartesTransporte.Add(oPartePartesTrans)
                ElseIf EDICPTramoUnidadVehic(0)?.UnidadesVehiculos(0)?.TransporteMaritimo IsNot Nothing AndAlso
                        EDICPTramoUnidadVehic(0)?.UnidadesVehiculos(0)?.TransporteMaritimo?.S_ParteTransporte IsNot Nothing Then

                    oPartePartesTrans.Id = 1
                    oPartePartesTrans.ParteTransporte = EDICPTramoUnidadVehic(0)?.UnidadesVehiculos(0)?.TransporteMaritimo?.S_ParteTransporte
                    ListPartesTransporte.Add(oPartePartesTrans)
                End If

                For Each Figura In EDICPTramoUnidadVehic

                    For Each item In Figura.UnidadesVehiculos

                        For Each TipoFigura In item.TipoFigura
                            Dim ResidenciaFiscale As String = ""
                            Dim pais As String
                            If TipoFigura.S_ResidenciaFiscalFiguraSpecified Then
                                ResidenciaFiscale = TipoFigura.S_ResidenciaFiscalFigura.ToString()
                            End If

                            ' The code is compared as a number: 1 makes an operator, 2 an owner, 3
                            ' a lessee and 4 a notified party; any other code is skipped.
                            If CDbl(TipoFigura.S_TipoFigura) = 1 Then
                                Dim iniciOpera = New CartaPorteCore.EntityObjects.CLS_CartaPorteOperador_Info()
                                With iniciOpera
                                    ' The domicile is mapped only when a freshly created entity
                                    ' already reports DomicilioEspecificado and the figure has
                                    ' contact data.
                                    If .DomicilioEspecificado AndAlso TipoFigura.DatoContacto IsNot Nothing Then
                                        pais = TipoFigura.DatoContacto.S_Pais.ToString()
                                        .Domicilio = If(TipoFigura.DatoContacto IsNot Nothing, DatosDomicilio(TipoFigura.DatoContacto.Contacto, TipoFigura.DatoContacto.ECorreo, TipoFigura.DatoContacto.S_Calle, TipoFigura.DatoContacto.S_CodigoPostal, TipoFigura.DatoContacto.S_Colonia, TipoFigura.DatoContacto.S_Estado, TipoFigura.DatoContacto.S_Localidad, TipoFigura.DatoContacto.S_Municipio, TipoFigura.DatoContacto.S_NumeroExterior, TipoFigura.DatoContacto.S_NumeroInterior, pais, TipoFigura.DatoContacto.S_Referencia, TipoFigura.DatoContacto.Telefono, False), Nothing)
                                    End If
                                    ' A figure counts as foreign exactly when its residence was
                                    ' flagged in the XML, which the exporter does only for foreign
                                    ' figures with a residence.
                                    .Extranjero = TipoFigura.S_ResidenciaFiscalFiguraSpecified
                                    .Nombre = TipoFigura.S_NombreFigura
                                    .NumLicencia = TipoFigura.S_NumLicencia
                                    .NumRegIdTrib = TipoFigura.S_NumRegIdTribFigura
                                    .ResidenciaFiscal = ResidenciaFiscale
                                    .RFC = TipoFigura.S_RFCFigura
                                End With
                                FiguraTransporte.Operadores.Add(iniciOpera)
                            ElseIf Not CDbl(TipoFigura.S_TipoFigura) = 1 Then
                                Select Case CDbl(TipoFigura.S_TipoFigura)
                                    Case 2
                                        Dim iniciPropietar = New CartaPorteCore.EntityObjects.CLS_CartaPortePropietario_Info()
                                        With iniciPropietar
                                            If .DomicilioEspecificado AndAlso TipoFigura.DatoContacto IsNot Nothing Then
                                                pais = TipoFigura.DatoContacto.S_Pais.ToString()
                                                .Domicilio = If(TipoFigura.DatoContacto IsNot Nothing, DatosDomicilio(TipoFigura.DatoContacto.Contacto, TipoFigura.DatoContacto.ECorreo, TipoFigura.DatoContacto.S_Calle, TipoFigura.DatoContacto.S_CodigoPostal, TipoFigura.DatoContacto.S_Colonia, TipoFigura.DatoContacto.S_Estado, TipoFigura.DatoContacto.S_Localidad, TipoFigura.DatoContacto.S_Municipio, TipoFigura.DatoContacto.S_NumeroExterior, TipoFigura.DatoContacto.S_NumeroInterior, pais, TipoFigura.DatoContacto.S_Referencia, TipoFigura.DatoContacto.Telefono, False), Nothing)
                                            End If
                                            .Extranjero = TipoFigura.S_ResidenciaFiscalFiguraSpecified
                                            .Nombre = TipoFigura.S_NombreFigura
                                            .NumRegIdTrib = TipoFigura.S_NumRegIdTribFigura
                                            .ResidenciaFiscal = ResidenciaFiscale
                                            .RFC = TipoFigura.S_RFCFigura
                                            .PartesTransporte = ListPartesTransporte
                                        End With
                                        FiguraTransporte.Propietarios.Add(iniciPropietar)
                                    Case 3
                                        Dim iniciArrendatarios = New CartaPorteCore.EntityObjects.CLS_CartaPorteArrendatario_Info()
                                        With iniciArrendatarios
                                            If .DomicilioEspecificado AndAlso TipoFigura.DatoContacto IsNot Nothing Then
                                                pais = TipoFigura.DatoContacto.S_Pais.ToString()
                                                .Domicilio = If(TipoFigura.DatoContacto IsNot Nothing, DatosDomicilio(TipoFigura.DatoContacto.Contacto, TipoFigura.DatoContacto.ECorreo, TipoFigura.DatoContacto.S_Calle, TipoFigura.DatoContacto.S_CodigoPostal, TipoFigura.DatoContacto.S_Colonia, TipoFigura.DatoContacto.S_Estado, TipoFigura.DatoContacto.S_Localidad, TipoFigura.DatoContacto.S_Municipio, TipoFigura.DatoContacto.S_NumeroExterior, TipoFigura.DatoContacto.S_NumeroInterior, pais, TipoFigura.DatoContacto.S_Referencia, TipoFigura.DatoContacto.Telefono, False), Nothing)
                                            End If
                                            .Extranjero = TipoFigura.S_ResidenciaFiscalFiguraSpecified
                                            .Nombre = TipoFigura.S_NombreFigura
                                            .NumRegIdTrib = TipoFigura.S_NumRegIdTribFigura
                                            .ResidenciaFiscal = ResidenciaFiscale
                                            .RFC = TipoFigura.S_RFCFigura
                                            .PartesTransporte = ListPartesTransporte
                                        End With
                                        FiguraTransporte.Arrendatarios.Add(iniciArrendatarios)
                                    Case 4
                                        Dim iniciNotificados = New CartaPorteCore.EntityObjects.CLS_CartaPorteNotificado_Info()
                                        With iniciNotificados
                                            If .DomicilioEspecificado AndAlso TipoFigura.DatoContacto IsNot Nothing Then
                                                pais = TipoFigura.DatoContacto.S_Pais.ToString()
                                                .Domicilio = If(TipoFigura.DatoContacto IsNot Nothing, DatosDomicilio(TipoFigura.DatoContacto.Contacto, TipoFigura.DatoContacto.ECorreo, TipoFigura.DatoContacto.S_Calle, TipoFigura.DatoContacto.S_CodigoPostal, TipoFigura.DatoContacto.S_Colonia, TipoFigura.DatoContacto.S_Estado, TipoFigura.DatoContacto.S_Localidad, TipoFigura.DatoContacto.S_Municipio, TipoFigura.DatoContacto.S_NumeroExterior, TipoFigura.DatoContacto.S_NumeroInterior, pais, TipoFigura.DatoContacto.S_Referencia, TipoFigura.DatoContacto.Telefono, False), Nothing)
                                            End If
                                            .Extranjero = TipoFigura.S_ResidenciaFiscalFiguraSpecified
                                            .Nombre = TipoFigura.S_NombreFigura
                                            .NumRegIdTrib = TipoFigura.S_NumRegIdTribFigura
                                            .ResidenciaFiscal = ResidenciaFiscale
                                            .RFC = TipoFigura.S_RFCFigura
                                        End With
                                        FiguraTransporte.Notificados.Add(iniciNotificados)

                                End Select
                            End If
                        Next
                    Next
                Next
                Return FiguraTransporte
            Catch ex As Exception
                Throw New Exception(String.Format("SetFigurasTransporte: {0}", ex.Message), ex)
            End Try
        End Function

        ''' <summary>
        ''' Builds one transport object from every leg and vehicle. All trailers and containers are
        ''' collected into shared lists, and a later vehicle's autotransport or maritime data
        ''' replaces an earlier one.
        ''' </summary>
        Private Function SetMediosTransporte(EDIMediosTransporte As EDICartaPorte30.EDICartaPorteRutaTramoUnidadVehiculo()) As CLS_ComplementoCartaPorte_Info.CLS_TipoTransporte_Info
            Try
                Dim ushueIfno As CartaPorteCore.EntityObjects.CLS_CartaPorteAutoTransporteFederal_Info.CLS_Remolque_Info
                Dim ListEDIRemolque As New List(Of CartaPorteCore.EntityObjects.CLS_CartaPorteAutoTransporteFederal_Info.CLS_Remolque_Info)

                Dim contenedor As CartaPorteCore.EntityObjects.CLS_CartaPorteTransporteMaritimo_Info.CLS_Contenedor_Info
                Dim ListEDIConte As New List(Of CartaPorteCore.EntityObjects.CLS_CartaPorteTransporteMaritimo_Info.CLS_Contenedor_Info)

                Dim comAuto = New CLS_ComplementoCartaPorte_Info.CLS_TipoTransporte_Info

                If EDIMediosTransporte Is Nothing Then : Return Nothing : End If

                For Each ocpTocpRemolques In EDIMediosTransporte

                    If ocpTocpRemolques.RemolquesContenedores IsNot Nothing Then
                        ' Trailers come from every RemolqueAutoTransporteFederal entry; the later
                        ' loop collects containers from every BarcazaMaritimo that has one.
                        For Each oEDIRem In ocpTocpRemolques.RemolquesContenedores
                            If oEDIRem.RemolqueAutoTransporteFederal IsNot Nothing Then
                                ushueIfno = New CartaPorteCore.EntityObjects.CLS_CartaPorteAutoTransporteFederal_Info.CLS_Remolque_Info

                                ushueIfno.Placa = oEDIRem.RemolqueAutoTransporteFederal.S_Placa
                                ushueIfno.SubTipoRemolque = oEDIRem.RemolqueAutoTransporteFederal.S_SubTipoRem

                                ListEDIRemolque.Add(ushueIfno)
                            End If
                        Next

                        For Each oEDIRemolBarTransm In ocpTocpRemolques.RemolquesContenedores
                            If oEDIRemolBarTransm.BarcazaMaritimo IsNot Nothing Then

                                If oEDIRemolBarTransm.BarcazaMaritimo.ContenedorMaritimo IsNot Nothing Then
                                    contenedor = New CartaPorteCore.EntityObjects.CLS_CartaPorteTransporteMaritimo_Info.CLS_Contenedor_Info

                                    contenedor.MatriculaContenedor = oEDIRemolBarTransm.BarcazaMaritimo.ContenedorMaritimo.S_MatriculaContenedor
                                    contenedor.TipoContenedor = oEDIRemolBarTransm.BarcazaMaritimo.ContenedorMaritimo.S_TipoContenedor
                                    contenedor.NumPrecinto = oEDIRemolBarTransm.BarcazaMaritimo.ContenedorMaritimo.S_NumPrecinto

                                    ListEDIConte.Add(contenedor)

                                End If

                            End If
                        Next
                    End If

                    If ocpTocpRemolques.UnidadesVehiculos IsNot Nothing Then
                        For Each oEDIAutoTranspor In ocpTocpRemolques.UnidadesVehiculos
                            If oEDIAutoTranspor.AutotransporteFederal IsNot Nothing Then

                                comAuto.AutotransporteFederal = New CartaPorteCore.EntityObjects.CLS_CartaPorteAutoTransporteFederal_Info
                                With comAuto.AutotransporteFederal
                                    .AnioModeloVM = CDec(oEDIAutoTranspor.AutotransporteFederal.S_AnioModeloVM)
                                    .CartaPorteId = CType(0, Int32)
                                    .ConfigVehicular = oEDIAutoTranspor.AutotransporteFederal.S_ConfigVehicular
                                    ' The general insurer and policy are filled from the cargo
                                    ' insurance, so a vehicle with autotransport data must also
                                    ' carry Seguros.
                                    .NombreAseguradora = oEDIAutoTranspor.Seguros.S_AseguraCarga
                                    .NumPolizaSeguro = oEDIAutoTranspor.Seguros.S_PolizaCarga
                                    .AseguraMedAmbiente = oEDIAutoTranspor.Seguros.S_AseguraMedAmbiente
                                    .PolizaMedAmbiente = oEDIAutoTranspor.Seguros.S_PolizaMedAmbiente
                                    .AseguraCarga = oEDIAutoTranspor.Seguros.S_AseguraCarga
                                    .PolizaCarga = oEDIAutoTranspor.Seguros.S_PolizaCarga
                                    .AseguraRespCivil = oEDIAutoTranspor.Seguros.S_AseguraRespCivil
                                    .PolizaRespCivil = oEDIAutoTranspor.Seguros.S_PolizaRespCivil
                                    .PrimaSeguro = oEDIAutoTranspor.Seguros.S_PrimaSeguro
                                    .PermisoSCT = oEDIAutoTranspor.AutotransporteFederal.S_PermSCT
                                    .PlacaVM = oEDIAutoTranspor.AutotransporteFederal.S_PlacaVM
                                    .PesoBrutoVehicular = CDec(oEDIAutoTranspor.AutotransporteFederal.S_PesoBrutoVehicular)
                                    ' Gets the shared trailer list gathered so far from all legs,
                                    ' not only the trailers of this vehicle.
                                    .Remolques = ListEDIRemolque

                                    'Campo obligatorio (cuando aplique el condicional)
                                    If oEDIAutoTranspor.AutotransporteFederal.S_PermSCT.Trim().Equals("TPXX00", StringComparison.OrdinalIgnoreCase) AndAlso String.IsNullOrWhiteSpace(oEDIAutoTranspor.AutotransporteFederal.S_NumPermisoSCT) Then
                                        .NumPermisoSCT = "Permiso no contemplado en el catálogo"
                                    Else
                                        .NumPermisoSCT = oEDIAutoTranspor.AutotransporteFederal.S_NumPermisoSCT
                                    End If
                                End With
                            End If

                            If oEDIAutoTranspor.TransporteMaritimo IsNot Nothing Then

                                comAuto.TransporteMaritimo = New CartaPorteCore.EntityObjects.CLS_CartaPorteTransporteMaritimo_Info

                                With comAuto.TransporteMaritimo
                                    .AnioEmbarcacion = Convert.ToDecimal(oEDIAutoTranspor.TransporteMaritimo.S_AnioEmbarcacion)
                                    .Calado = oEDIAutoTranspor.TransporteMaritimo.S_Calado
                                    .Eslora = oEDIAutoTranspor.TransporteMaritimo.S_Eslora
                                    .LineaNaviera = oEDIAutoTranspor.TransporteMaritimo.S_LineaNaviera
                                    .Manga = oEDIAutoTranspor.TransporteMaritimo.S_Manga
                                    .Matricula = oEDIAutoTranspor.TransporteMaritimo.S_Matricula
                                    .NacionalidadEmbarcacion = oEDIAutoTranspor.TransporteMaritimo.S_NacionalidadEmbarc
                                    .NombreAgenteNaviero = oEDIAutoTranspor.TransporteMaritimo.S_NombreAgenteNaviero
                                    ' The maritime insurer and policy also come from the cargo
                                    ' insurance fields of the same vehicle's Seguros.
                                    .NombreAseguradora = oEDIAutoTranspor.Seguros.S_AseguraCarga
                                    .NombreEmbarcacion = oEDIAutoTranspor.TransporteMaritimo.S_NombreEmbarc
                                    .NumAutorizacionNaviero = oEDIAutoTranspor.TransporteMaritimo.S_NumAutorizacionNaviero
                                    .NumConocimientoEmbarque = oEDIAutoTranspor.TransporteMaritimo.S_NumConocEmbarc
                                    .NumeroCertificadoITC = oEDIAutoTranspor.TransporteMaritimo.S_NumCertITC
                                    .NumeroOMI = oEDIAutoTranspor.TransporteMaritimo.S_NumeroOMI
                                    .NumPermisoSCT = oEDIAutoTranspor.TransporteMaritimo.S_NumPermisoSCT
                                    .NumPolizaSeguro = oEDIAutoTranspor.Seguros.S_PolizaCarga
                                    .NumViaje = oEDIAutoTranspor.TransporteMaritimo.S_NumViaje
                                    .PermisoSCT = oEDIAutoTranspor.TransporteMaritimo.S_PermSCT
                                    .TipoCarga = oEDIAutoTranspor.TransporteMaritimo.S_TipoCarga
                                    .TipoEmbarcacion = oEDIAutoTranspor.TransporteMaritimo.S_TipoEmbarcacion
                                    .UnidadesArqueoBruto = oEDIAutoTranspor.TransporteMaritimo.S_UnidadesDeArqBruto

                                    ' Gets the shared container list from all legs, so every
                                    ' container found is attached to this maritime entry.
                                    .Contenedores = ListEDIConte

                                End With
                            End If

                        Next
                    End If

                Next

                Return comAuto
            Catch ex As Exception
                Throw New Exception(String.Format("SetMediosTransporte: {0}", ex.Message), ex)
            End Try
        End Function

        ''' <summary>
        ''' Returns Object: an EDI Domicilio when IsEDI is True, otherwise a CLS_Domicilio_Info.
        ''' Blank strings become Nothing, and callers cast the result to the type they need.
        ''' </summary>
        Private Function DatosDomicilio(contacto As String, correo As String, calle As String, CP As String, colonia As String, estado As String, localidad As String, municipio As String, numExt As String, numInt As String, pais As String, referencia As String, telefono As String, IsEDI As Boolean)
            Dim oEDI As Object
            If IsEDI Then
                oEDI = New EDICartaPorteCore.EDICartaPorte30.Domicilio
            Else
                oEDI = New CartaPorteCore.EntityObjects.CLS_Domicilio_Info
            End If

            ' The With block binds members at run time on the Object, so each branch may only use
            ' member names its own type has.
            With oEDI
                If IsEDI Then
                    .Contacto = If(String.IsNullOrWhiteSpace(contacto), Nothing, contacto)
                    .ECorreo = If(String.IsNullOrWhiteSpace(correo), Nothing, correo)
                    .S_Calle = If(String.IsNullOrWhiteSpace(calle), Nothing, calle)
                    .S_CodigoPostal = If(String.IsNullOrWhiteSpace(CP), Nothing, CP)
                    .S_Colonia = If(String.IsNullOrWhiteSpace(colonia), Nothing, colonia)
                    .S_Estado = If(String.IsNullOrWhiteSpace(estado), Nothing, estado)
                    .S_Localidad = If(String.IsNullOrWhiteSpace(localidad), Nothing, localidad)
                    .S_Municipio = If(String.IsNullOrWhiteSpace(municipio), Nothing, municipio)
                    .S_NumeroExterior = If(String.IsNullOrWhiteSpace(numExt), Nothing, numExt)
                    .S_NumeroInterior = If(String.IsNullOrWhiteSpace(numInt), Nothing, numInt)
                    ' A blank country becomes Cat_Pais 0; any other value must be an exact member
                    ' name or Enum.Parse throws.
                    .S_Pais = CType(If(String.IsNullOrWhiteSpace(pais), 0, [Enum].Parse(GetType(Cat_Pais), pais)), Cat_Pais)
                    .S_Referencia = If(String.IsNullOrWhiteSpace(referencia), Nothing, referencia)
                    .Telefono = If(String.IsNullOrWhiteSpace(telefono), Nothing, telefono)
                Else

                    ' The entity branch has no contact, mail or phone members, so those three
                    ' arguments are dropped here.
                    .Calle = If(String.IsNullOrWhiteSpace(calle), Nothing, calle)
                    .CodigoPostal = If(String.IsNullOrWhiteSpace(CP), Nothing, CP)
                    .Colonia = If(String.IsNullOrWhiteSpace(colonia), Nothing, colonia)
                    .Estado = If(String.IsNullOrWhiteSpace(estado), Nothing, estado)
                    .Localidad = If(String.IsNullOrWhiteSpace(localidad), Nothing, localidad)
                    .Municipio = If(String.IsNullOrWhiteSpace(municipio), Nothing, municipio)
                    .NumeroExterior = If(String.IsNullOrWhiteSpace(numExt), Nothing, numExt)
                    .NumeroInterior = If(String.IsNullOrWhiteSpace(numInt), Nothing, numInt)
                    .Pais = If(String.IsNullOrWhiteSpace(pais), Nothing, pais)
                    .Referencia = If(String.IsNullOrWhiteSpace(referencia), Nothing, referencia)

                End If
            End With

            Return oEDI
        End Function

        ''' <summary>
        ''' Guarda el Id de carta porte en tabla relacionada a la operación
        ''' </summary>
        ''' <param name="OperacionBookId"></param>
        ''' <param name="OperacionId"></param>
        ''' <param name="CartaPorteId"></param>
        ''' <remarks></remarks>
        Public Sub SetCartaPorteOperacionId(OperacionBookId As Integer, OperacionId As Integer, CartaPorteId As Integer)
            Try
                ' Links the complement to an operation through the DAL; exceptions are rewrapped
                ' with the method name.
                Me.EDICartaPorteDAL.SetCartaPorteOperacionId(OperacionBookId, OperacionId, CartaPorteId)
            Catch ex As Exception
                Throw New Exception(String.Format("SetCartaPorteOperacionId: {0}", ex.Message), ex)
            End Try
        End Sub

        ''' <summary>
        ''' Crea un dataset de carta porte
        ''' </summary>
        ''' <param name="CartaPorteId">Identificador de carta porte</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CreateDataSetCartaPorte(CartaPorteId As Integer) As CLS_ComplementoCartaPorte_Info
            Try

                ' Only a name for GetCartaPorteById, kept with its own error prefix.
                Return Me.GetCartaPorteById(CartaPorteId)

            Catch ex As Exception
                Throw New Exception(String.Format("CreateDataSetCartaPorte: {0}", ex.Message), ex)
            End Try
        End Function

        Public Function GetCartaPorteById(cartaPorteId As Integer) As CLS_ComplementoCartaPorte_Info
            ' The DAL returns the raw DataSet, and OperacionBAL maps it through a call bound at
            ' run time. CreateEDICCPByCCartaPorte treats a Nothing result as an unknown id.
            Return Me.OperacionBAL.GetOperacionCartaPorte(Me.GetOperacionCartaPorteDataSet(cartaPorteId))

        End Function

        ''' <summary>
        ''' Obtiene los datos de la carta porte
        ''' </summary>
        ''' <param name="CartaPorteId">Identificador de carta porte</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetOperacionCartaPorteDataSet(CartaPorteId As Integer) As DataSet
            Return Me.EDICartaPorteDAL.GetComplementoCartaPorteDataSet(CartaPorteId)
        End Function

        ''' <summary>
        ''' Inserta Complemento Carta Porte
        ''' </summary>
        ''' <param name="CCartaPorte"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function SaveComplementoCartaPorte(ByVal CCartaPorte As CLS_ComplementoCartaPorte_Info, EDICP As CLS_EDICartaPorte_Info, operacion_info As CLS_OperacionInfo) As Integer
            Try

                ' A Nothing complement returns 0 and never reaches the DAL, so
                ' InsertCCartaPorteByEDI then stamps "0" as the id.
                If CCartaPorte IsNot Nothing Then
                    Return Me.EDICartaPorteDAL.SaveComplementoCartaPorte(CCartaPorte, EDICP, operacion_info)
                Else
                    Return 0
                End If

            Catch ex As Exception
                Throw New Exception(String.Format("SaveComplementoCartaPorte: {0}", ex.Message), ex)
            End Try
        End Function

        ''' <summary>
        ''' Guarda Carta Porte
        ''' </summary>
        ''' <param name="EntityObject">Datos de la carta porte</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Save(ByVal EntityObject As CLS_EDICartaPorte_Info) As Integer
            Try

                If Not EntityObject Is Nothing Then
                    With EntityObject
                        ' Id 0 means new: the DAL's insert result is returned. Otherwise the
                        ' existing Id is returned when the update touched at least one row, and 0
                        ' when it touched none.
                        If .Id = 0 Then
                            Return Me.EDICartaPorteDAL.Insert(EntityObject)
                        Else
                            Return If(Me.EDICartaPorteDAL.Update(EntityObject) > 0, .Id, 0)
                        End If
                    End With
                Else
                    ' Thrown inside the Try, so callers receive it rewrapped with the "Save: "
                    ' prefix.
                    Throw New Exception("No recibí el parámetro correcto para guardar los datos.")
                End If

            Catch ex As Exception
                Throw New Exception(String.Format("Save: {0}", ex.Message), ex)
            End Try
        End Function

        Public Sub CreateProcedure_SetCartaPorteOperacionId()
            Try
                ' Asks the DAL to create the stored procedure; like the next two wrappers, only
                ' the message text is kept when it fails.
                Me.EDICartaPorteDAL.CreateProcedure_SetCartaPorteOperacionId()
            Catch ex As Exception
                Throw New Exception(String.Format("CreateProcedure_SetCartaPorteOperacionId: {0}", ex.Message))
            End Try
        End Sub
        Public Sub CreateProcedure_GetCartaPorteById()
            Try
                Me.EDICartaPorteDAL.CreateProcedure_GetCartaPorteById()
            Catch ex As Exception
                Throw New Exception(String.Format("CreateProcedure_GetCartaPorteById: {0}", ex.Message))
            End Try
        End Sub
        Public Sub CreateProcedure_DeleteCartaPorte()
            Try
                Me.EDICartaPorteDAL.CreateProcedure_DeleteCartaPorte()
            Catch ex As Exception
                Throw New Exception(String.Format("CreateProcedure_DeleteCartaPorte: {0}", ex.Message))
            End Try
        End Sub

        Public Sub DeleteCartaPorte(CartaPorteId As Integer)
            Try
                ' Deletes through the DAL by complement id; the rethrown exception keeps only the
                ' message.
                Me.EDICartaPorteDAL.DeleteCartaPorte(CartaPorteId)


            Catch ex As Exception
                Throw New Exception(String.Format("DeleteCartaPorte: {0}", ex.Message))
            End Try
        End Sub

#End Region

#End Region

#Region "Importar Documento"
        Public Function ImportDocumentGrid(FilePath As String, dt As DataTable)
            ' The row is created from the table's schema but not added, so the caller must add it.
            ' dt needs FileName and FilePath columns.
            Dim NewRow As DataRow = dt.NewRow()
            ' The file name is the text after the last backslash, so "in\a.xml" gives "a.xml".
            NewRow("FileName") = FilePath.Split("\").Last()
            NewRow("FilePath") = FilePath
            Return NewRow
        End Function

        Public Function ImportDocument(FilePath As String, EntityEDICP As CLS_EDICartaPorte_Info, dt As DataTable) As DataTable
            ' Clone copies only the schema, so the returned table holds exactly the one result row
            ' for this file.
            Dim ds As DataTable = dt.Clone()
            Dim NewRow As DataRow = ds.NewRow()

            ' Both folders are built from the current working directory and are not created here;
            ' if one is missing the move fails and the catch below records the message.
            Dim ErrorPath As String = System.Environment.CurrentDirectory + "\EDICartaPorteXML\Errores"
            Dim ProcesedPath As String = System.Environment.CurrentDirectory + "\EDICartaPorteXML\Procesados"
            Dim fileName As String = FilePath.Split("\").Last()
            ' Removing "\" plus the file name leaves the folder part, so "in\a.xml" gives "in".
            Dim filePathAux As String = FilePath.Replace("\" + fileName, "")
            Try
                ' A file that could not be mapped gets a failure row and is moved to the Errores
                ' folder.
                If EntityEDICP Is Nothing Then
                    NewRow("FileName") = FilePath.Split("\").Last()
                    NewRow("FilePath") = filePathAux
                    NewRow("IsImport") = "0"
                    NewRow("ResultMessage") = "No se pudo importar correctamente. Favor de verificarel el xml."
                    MoveXML(FilePath, ErrorPath)
                    ds.Rows.Add(NewRow)
                    Return ds
                End If

                NewRow("FileName") = FilePath.Split("\").Last()
                NewRow("Version") = EntityEDICP.Version
                NewRow("IdentificadorUUID") = EntityEDICP.IdentificadorUUID
                NewRow("S_NumeroGuiaIdentificacion") = EntityEDICP.S_NumeroGuiaIdentificacion
                NewRow("S_DescripcionGuiaIdentificacion") = EntityEDICP.S_DescripcionGuiaIdentificacion
                NewRow("S_PesoGuiaIdentificacion") = EntityEDICP.S_PesoGuiaIdentificacion
                NewRow("Instruccion") = EntityEDICP.Instruccion
                NewRow("S_RFCRemitente") = EntityEDICP.S_RFCRemitente
                NewRow("RFCContratante") = EntityEDICP.RFCContratante
                NewRow("RFCPagador") = EntityEDICP.RFCPagador
                NewRow("IDRemitente") = EntityEDICP.IDRemitente
                NewRow("IDContratante") = EntityEDICP.IDContratante
                NewRow("IDPagador") = EntityEDICP.IDPagador
                NewRow("SecuenciaEntradaOSalidaDelPais") = EntityEDICP.SecuenciaEntradaOSalidaDelPais
                NewRow("S_NombreRemitente") = EntityEDICP.S_NombreRemitente
                NewRow("S_NumRegIdTrib") = EntityEDICP.S_NumRegIdTrib
                NewRow("S_ResidenciaFiscal") = EntityEDICP.S_ResidenciaFiscal
                NewRow("S_TranspInternacional") = EntityEDICP.S_TranspInternacional
                NewRow("S_EntradaMercancia") = EntityEDICP.S_EntradaMercancia
                NewRow("S_SalidaMercancia") = EntityEDICP.S_SalidaMercancia
                NewRow("S_ViaEntrada") = EntityEDICP.S_ViaEntrada
                NewRow("S_ViaSalida") = EntityEDICP.S_ViaSalida
                NewRow("S_PaisOrigen") = EntityEDICP.S_PaisOrigen
                NewRow("S_PaisDestino") = EntityEDICP.S_PaisDestino
                NewRow("FilePath") = filePathAux
                NewRow("ResultMessage") = "Importado Correctamente"
                NewRow("IsImport") = "1"
                NewRow("S_IdCCP") = EntityEDICP.S_IdCCP

                ' The move happens after the row is filled but before it is added. If the move
                ' throws, the catch adds the same row, now marked as not imported, with the error
                ' message.
                MoveXML(FilePath, ProcesedPath)
                ds.Rows.Add(NewRow)
                Return ds
            Catch ex As Exception
                ' The row keeps whatever columns were set before the failure, with the message and
                ' the IsImport flag replaced.
                NewRow("ResultMessage") = ex.Message
                NewRow("IsImport") = "0"
                ds.Rows.Add(NewRow)
                Return ds
            End Try

        End Function
        Public Sub MoveXML(FilePath As String, NewFilePath As String)
            ' The target keeps the original file name inside the new folder.
            Dim fullFilePath = NewFilePath + "\" + FilePath.Split("\").Last()
            Try
                If System.IO.File.Exists(FilePath) Then
                    ' File.Move fails when the target exists, so an older copy with the same name
                    ' is deleted first and the latest import replaces it.
                    If System.IO.File.Exists(fullFilePath) Then
                        System.IO.File.Delete(fullFilePath)
                    End If
                    ' A source that no longer exists is skipped without error, so moving the same
                    ' path twice does not throw.
                    System.IO.File.Move(FilePath, fullFilePath)
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("MoveXML: {0}", ex.Message), ex)
            End Try
        End Sub
#End Region

#End Region

    End Class

End Namespace
