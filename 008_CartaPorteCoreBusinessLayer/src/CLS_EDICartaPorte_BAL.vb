' Converts carta porte complements between the application's entity objects and the EDI XML model,
' and manages the files and database records around that conversion. On export, CreateEDIXMLFile
' loads a stored complement by id and CreateEDICCPByCCartaPorte maps it to the EDI model. The
' model is then serialized, and DeleteXmlAttributes strips placeholder attributes before the file
' is written. On import, DeleteEmptyAttributes cleans the document, CreateCCPByEDIXMLFile and the
' private Set* helpers rebuild the complement, SetDataEntityEDICartaPorte builds the header
' entity, and SaveComplementoCartaPorte hands both to the data layer. Both directions share the
' same conventions: OR/DE prefixes on stop IDs, Secuencia numbers that tie goods quantities to
' stops, and figure type codes 1 to 4. GetBookStructure and GetTemplateFields describe the eBook
' layout, and the data-layer object created in the constructor supplies the connection string and
' the data calls.
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml
Imports CartaPorteCore.EntityObjects
Imports CartaPorteCore.General.CLS_Enumeradores
Imports EDICartaPorteCore
Imports LORVAVEX.MINETRA.CoreFoundation

''' <summary>
''' The public members are the entry points for export, import, eBook layout, stored-procedure setup
''' and file moves. The private Set* helpers and DatosDomicilio exist only to serve the two mapping
''' directions.
''' </summary>
Public Class CLS_EDICartaPorte_BAL
    Public Const TemplateVersion As String = "1.0.0.0"
    ''' <summary>
    ''' BookName is reused in several places: as the book name, header table name and template
    ''' description in GetBookStructure; as the root element whose empty attributes
    ''' DeleteEmptyAttributes removes; and as the output folder name in CreateEDIXMLFile. Changing
    ''' it affects each of these at once.
    ''' </summary>
    Public Const BookName As String = "EDICartaPorte"

#Region "Variables miembro"
    ''' <summary>
    ''' Created in the constructor. ConnectionString reads and writes straight through to this
    ''' object, and the load, save and operation-link calls below are delegated to it.
    ''' </summary>
    Protected EDICartaPorteDAL As DataLayer.CLS_EDICartaPorte_DAL
    ''' <summary>
    ''' Declared without a type, so it is an Object. GetCartaPorteById therefore calls
    ''' GetOperacionCartaPorte on it through late binding, and the call is resolved only at run
    ''' time.
    ''' </summary>
    Private OperacionBAL

#End Region

#Region "Propiedades"
    ''' <summary>
    ''' No backing field exists here. The value lives on the data-layer object, and both
    ''' CreateProcedure_* methods pass it to SqlHelper, so it should be assigned before those calls
    ''' run.
    ''' </summary>
    Public Property ConnectionString() As String
        Get
            Return EDICartaPorteDAL.ConnectionString
        End Get
        Set(Value As String)
            EDICartaPorteDAL.ConnectionString = Value
        End Set
    End Property
#End Region

#Region "Constructores"
    ''' <summary>
    ''' Both collaborators are created eagerly, so ConnectionString and the data methods can be used
    ''' right after New. No connection string is assigned here.
    ''' </summary>
    Sub New()
        OperacionBAL = New CLS_OperacionCartaPorte_BAL()
        EDICartaPorteDAL = New DataLayer.CLS_EDICartaPorte_DAL
    End Sub
#End Region

#Region "Metodos"
    ''' <summary>
    ''' Metodo que se utiliza para definir los campos del moodelo de eBook 'EDICartaPorte'.
    ''' </summary>
    Public Function GetBookStructure(AssemblyName As String) As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
        ' The header and detail table names are fixed literals. The template receives the version
        ' constant and the field list from GetTemplateFields, which derived classes can override
        ' to change the layout without touching this method.
        Try
            Dim BookTitle As String = String.Format("Book {0}", BookName)
            Dim BookInfo As New eBook.EntityObjects.CLS_BookInfo
            With BookInfo
                .Name = BookName
                .Description = "Datos generales del EDI Carta Porte."
                .HeaderTableName = BookName
                .DetailTableName = "EDICartaPorteDET"
                .Status = eBook.EntityObjects.CLS_BookInfo.eStatus.Activo
            End With
            Dim TemplateInfo As New eBook.BusinessLayer.CLS_Template
            With TemplateInfo
                .Version = TemplateVersion
                .Description = BookName
                .Fields = GetTemplateFields()
            End With
            Return New eBook.BusinessLayer.CLS_BookStructure(AssemblyName, BookInfo, BookTitle, TemplateInfo)
        Catch ex As Exception
            ' On failure the message is prefixed with the method name, written to the console, and
            ' rethrown as a new exception that carries only that text.
            Dim Message As String = String.Format("GetBookStructure: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function

    ''' <summary>
    ''' Metodo que se utiliza para definir los campos del moodelo de eBook 'EDICartaPorte'.
    ''' </summary>
    Public Overridable Function GetTemplateFields() As eBook.BusinessLayer.CLS_Template_Field_Collection
        ' Fields are added in display order. Each field's vertical position and tab order are
        ' computed from how many fields the collection already holds, so inserting, removing or
        ' moving a block shifts every field that follows it.
        Dim TemplateFieldColl As New eBook.BusinessLayer.CLS_Template_Field_Collection

        '-- Columna Izquierda -------------------------------------------
        '----------------------------------------------------------------
        'Objeto complejo
        Dim TemplateField As New eBook.BusinessLayer.CLS_Template_Fields
        ' Every field in this method uses section 'E' and X = 5. Coord_Y spaces rows 21 units
        ' apart starting at 5, so this first field (Count = 0) sits at Y = 5 and the second at Y =
        ' 26.
        With TemplateField
            .Description = "Version"
            .SectionType = "E"c
            .FieldType = "TEXTO"
            .FieldName = "Version"
            .Length = 10
            .Coord_X = 5
            .Coord_Y = 5 + TemplateFieldColl.Count * 21
            .Width = 112
        End With
        'Agregar a la colección
        TemplateFieldColl.Add(TemplateField)

        TemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        With TemplateField
            .Description = "IdentificadorUUID"
            .SectionType = "E"c
            .FieldType = "TEXTO"
            .FieldName = "IdentificadorUUID"
            .Length = 150
            .Coord_X = 5
            .Coord_Y = 5 + TemplateFieldColl.Count * 21
            .Width = 112
        End With
        'Agregar a la colección
        TemplateFieldColl.Add(TemplateField)

        ' From this field onward, TabIndex is set to four times the current count; the first two
        ' fields leave TabIndex untouched. Here Count = 2, which gives TabIndex 8 and Coord_Y = 5
        ' + 2 * 21 = 47.
        TemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        With TemplateField
            .Description = "S_NumeroGuiaIdentificacion"
            .SectionType = "E"c
            .FieldType = "TEXTO"
            .TabIndex = TemplateFieldColl.Count * 4
            .FieldName = "S_NumeroGuiaIdentificacion"
            .Length = 50
            .Coord_X = 5
            .Coord_Y = 5 + TemplateFieldColl.Count * 21
            .Width = 112
        End With
        'Agregar a la colección
        TemplateFieldColl.Add(TemplateField)

        TemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        With TemplateField
            .Description = "S_DescripcionGuiaIdentificacion"
            .SectionType = "E"c
            .FieldType = "TEXTO"
            .TabIndex = TemplateFieldColl.Count * 4
            .FieldName = "S_DescripcionGuiaIdentificacion"
            .Length = 500
            .Coord_X = 5
            .Coord_Y = 5 + TemplateFieldColl.Count * 21
            .Width = 112
        End With
        'Agregar a la colección
        TemplateFieldColl.Add(TemplateField)

        TemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        With TemplateField
            .Description = "S_PesoGuiaIdentificacion"
            .SectionType = "E"c
            .FieldType = "TEXTO"
            .TabIndex = TemplateFieldColl.Count * 4
            .FieldName = "S_PesoGuiaIdentificacion"
            .Length = 100
            .Coord_X = 5
            .Coord_Y = 5 + TemplateFieldColl.Count * 21
            .Width = 112
        End With
        'Agregar a la colección
        TemplateFieldColl.Add(TemplateField)

        TemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        With TemplateField
            .Description = "Instrucion"
            .SectionType = "E"c
            .FieldType = "TEXTO"
            .TabIndex = TemplateFieldColl.Count * 4
            .FieldName = "Instruccion"
            .Length = 1000
            .Coord_X = 5
            .Coord_Y = 5 + TemplateFieldColl.Count * 21
            .Width = 112
        End With
        'Agregar a la colección
        TemplateFieldColl.Add(TemplateField)

        TemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        With TemplateField
            .Description = "S_RFCRemitente"
            .SectionType = "E"c
            .FieldType = "TEXTO"
            .TabIndex = TemplateFieldColl.Count * 4
            .FieldName = "S_RFCRemitente"
            .Length = 20
            .Coord_X = 5
            .Coord_Y = 5 + TemplateFieldColl.Count * 21
            .Width = 112
        End With
        'Agregar a la colección
        TemplateFieldColl.Add(TemplateField)

        TemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        With TemplateField
            .Description = "RFCPagador"
            .SectionType = "E"c
            .FieldType = "TEXTO"
            .TabIndex = TemplateFieldColl.Count * 4
            .FieldName = "RFCPagador"
            .Length = 20
            .Coord_X = 5
            .Coord_Y = 5 + TemplateFieldColl.Count * 21
            .Width = 112
        End With
        'Agregar a la colección
        TemplateFieldColl.Add(TemplateField)

        ' The three ID fields use the NUMERO type, unlike the text RFC fields before them, but
        ' they keep the same Length of 50 as many text fields.
        TemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        With TemplateField
            .Description = "IDRemitente"
            .SectionType = "E"c
            .FieldType = "NUMERO"
            .TabIndex = TemplateFieldColl.Count * 4
            .FieldName = "IDRemitente"
            .Length = 50
            .Coord_X = 5
            .Coord_Y = 5 + TemplateFieldColl.Count * 21
            .Width = 112
        End With
        'Agregar a la colección
        TemplateFieldColl.Add(TemplateField)

        TemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        With TemplateField
            .Description = "IDContratante"
            .SectionType = "E"c
            .FieldType = "NUMERO"
            .TabIndex = TemplateFieldColl.Count * 4
            .FieldName = "IDContratante"
            .Length = 50
            .Coord_X = 5
            .Coord_Y = 5 + TemplateFieldColl.Count * 21
            .Width = 112
        End With
        'Agregar a la colección
        TemplateFieldColl.Add(TemplateField)

        TemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        With TemplateField
            .Description = "IDPagador"
            .SectionType = "E"c
            .FieldType = "NUMERO"
            .TabIndex = TemplateFieldColl.Count * 4
            .FieldName = "IDPagador"
            .Length = 50
            .Coord_X = 5
            .Coord_Y = 5 + TemplateFieldColl.Count * 21
            .Width = 112
        End With
        'Agregar a la colección
        TemplateFieldColl.Add(TemplateField)

        TemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        With TemplateField
            .Description = "SecuenciaEntradaOSalidaDelPais"
            .SectionType = "E"c
            .FieldType = "TEXTO"
            .TabIndex = TemplateFieldColl.Count * 4
            .FieldName = "SecuenciaEntraOSalidaDelPais"
            .Length = 500
            .Coord_X = 5
            .Coord_Y = 5 + TemplateFieldColl.Count * 21
            .Width = 112
        End With
        'Agregar a la colección
        TemplateFieldColl.Add(TemplateField)

        ' Description and FieldName are set independently. For several fields from here on, the S_
        ' prefix appears only in the description, as with the sender name, the entry and exit
        ' route, and the origin and destination country.
        TemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        With TemplateField
            .Description = "S_NombreRemitente"
            .SectionType = "E"c
            .FieldType = "TEXTO"
            .TabIndex = TemplateFieldColl.Count * 4
            .FieldName = "NombreRemitente"
            .Length = 100
            .Coord_X = 5
            .Coord_Y = 5 + TemplateFieldColl.Count * 21
            .Width = 112
        End With
        'Agregar a la colección
        TemplateFieldColl.Add(TemplateField)


        TemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        With TemplateField
            .Description = "S_NumRegIdTrib"
            .SectionType = "E"c
            .FieldType = "TEXTO"
            .TabIndex = TemplateFieldColl.Count * 4
            .FieldName = "S_NumRegIdTrib"
            .Length = 100
            .Coord_X = 5
            .Coord_Y = 5 + TemplateFieldColl.Count * 21
            .Width = 112
        End With
        'Agregar a la colección
        TemplateFieldColl.Add(TemplateField)

        TemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        With TemplateField
            .Description = "S_ResidenciaFiscal"
            .SectionType = "E"c
            .FieldType = "TEXTO"
            .TabIndex = TemplateFieldColl.Count * 4
            .FieldName = "S_ResidenciaFiscal"
            .Length = 30
            .Coord_X = 5
            .Coord_Y = 5 + TemplateFieldColl.Count * 21
            .Width = 112
        End With
        'Agregar a la colección
        TemplateFieldColl.Add(TemplateField)

        ' This is the only field with the SINO type. It matches S_TranspInternacional, which
        ' SetDataEntityEDICartaPorte fills with a Boolean.
        TemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        With TemplateField
            .Description = "S_TranspInternacional"
            .SectionType = "E"c
            .FieldType = "SINO"
            .TabIndex = TemplateFieldColl.Count * 4
            .FieldName = "S_TranspInternacional"
            .Length = 20
            .Coord_X = 5
            .Coord_Y = 5 + TemplateFieldColl.Count * 21
            .Width = 112
        End With
        'Agregar a la colección
        TemplateFieldColl.Add(TemplateField)


        TemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        With TemplateField
            .Description = "S_EntradaMercancia"
            .SectionType = "E"c
            .FieldType = "TEXTO"
            .TabIndex = TemplateFieldColl.Count * 4
            .FieldName = "S_EntradaMercancia"
            .Length = 50
            .Coord_X = 5
            .Coord_Y = 5 + TemplateFieldColl.Count * 21
            .Width = 112
        End With
        'Agregar a la colección
        TemplateFieldColl.Add(TemplateField)

        TemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        With TemplateField
            .Description = "S_SalidaMercancia"
            .SectionType = "E"c
            .FieldType = "TEXTO"
            .TabIndex = TemplateFieldColl.Count * 4
            .FieldName = "S_SalidaMercancia"
            .Length = 50
            .Coord_X = 5
            .Coord_Y = 5 + TemplateFieldColl.Count * 21
            .Width = 112
        End With
        'Agregar a la colección
        TemplateFieldColl.Add(TemplateField)

        TemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        With TemplateField
            .Description = "S_ViaEntrada"
            .SectionType = "E"c
            .FieldType = "TEXTO"
            .TabIndex = TemplateFieldColl.Count * 4
            .FieldName = "ViaEntrada"
            .Length = 50
            .Coord_X = 5
            .Coord_Y = 5 + TemplateFieldColl.Count * 21
            .Width = 112

        End With
        'Agregar a la colección
        TemplateFieldColl.Add(TemplateField)

        TemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        With TemplateField
            .Description = "S_ViaSalida"
            .SectionType = "E"c
            .FieldType = "TEXTO"
            .TabIndex = TemplateFieldColl.Count * 4
            .FieldName = "ViaSalida"
            .Length = 50
            .Coord_X = 5
            .Coord_Y = 5 + TemplateFieldColl.Count * 21
            .Width = 112
        End With
        'Agregar a la colección
        TemplateFieldColl.Add(TemplateField)

        TemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        With TemplateField
            .Description = "S_PaisOrigen"
            .SectionType = "E"c
            .FieldType = "TEXTO"
            .TabIndex = TemplateFieldColl.Count * 4
            .FieldName = "PaisOrigen"
            .Length = 50
            .Coord_X = 5
            .Coord_Y = 5 + TemplateFieldColl.Count * 21
            .Width = 112
        End With
        'Agregar a la colección
        TemplateFieldColl.Add(TemplateField)

        TemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        With TemplateField
            .Description = "S_PaisDestino"
            .SectionType = "E"c
            .FieldType = "TEXTO"
            .TabIndex = TemplateFieldColl.Count * 4
            .FieldName = "PaisDestino"
            .Length = 50
            .Coord_X = 5
            .Coord_Y = 5 + TemplateFieldColl.Count * 21
            .Width = 112
        End With
        'Agregar a la colección
        TemplateFieldColl.Add(TemplateField)

        ' This is the only field with Width 50 instead of 112. InsertCCartaPorteByEDI fills the
        ' matching entity property with the id returned by SaveComplementoCartaPorte.
        TemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        With TemplateField
            .Description = "CartaPorteID"
            .SectionType = "E"c
            .FieldType = "NUMERO"
            .TabIndex = TemplateFieldColl.Count * 4
            .FieldName = "CartaPorteID"
            .Length = 50
            .Coord_X = 5
            .Coord_Y = 5 + TemplateFieldColl.Count * 21
            .Width = 50
        End With
        'Agregar a la colección
        TemplateFieldColl.Add(TemplateField)

        ' This field has the largest Length in the list and holds the whole XML text that
        ' SetDataEntityEDICartaPorte stores in the entity's EDICPXML. As the 24th field it gets
        ' Coord_Y = 5 + 23 * 21 = 488 and TabIndex 92.
        TemplateField = New eBook.BusinessLayer.CLS_Template_Fields
        With TemplateField
            .Description = "EDICPXML"
            .SectionType = "E"c
            .FieldType = "TEXTO"
            .TabIndex = TemplateFieldColl.Count * 4
            .FieldName = "EDICPXML"
            .Length = 9000
            .Coord_X = 5
            .Coord_Y = 5 + TemplateFieldColl.Count * 21
            .Width = 112
        End With
        'Agregar a la colección
        TemplateFieldColl.Add(TemplateField)

        ' The returned collection holds 24 fields in the order they were added, and a fresh
        ' collection is built on every call.
        Return TemplateFieldColl

    End Function

#Region "EDI"

    ''' <summary>
    ''' Export entry point. It maps the stored complement with the given id to the EDI model,
    ''' serializes it, removes the placeholder date and distance attributes, and writes the result
    ''' into a folder named after BookName in the current directory. For id 42 the file is
    ''' CartaPorte_42.xml in that folder, and File.WriteAllText overwrites any existing file with
    ''' that name.
    ''' </summary>
    Public Sub CreateEDIXMLFile(IdComplementoCartaPorte As Integer)

        Try

            Dim xEDICartaPorte As EDICartaPorteCore.EDICartaPorte = CreateEDICCPByCCartaPorte(IdComplementoCartaPorte)
            Dim XMLText As String = EDICartaPorteCore.Funciones.FuncionesEDICP.Serialize(xEDICartaPorte)

            ' This step must run after serialization. The mapping fills the unused arrival or
            ' departure slot of each stop with Date.MinValue, and this pass removes those
            ' attributes, plus the distance on origin stops, based on each stop's OR/DE prefix.
            XMLText = DeleteXmlAttributes(XMLText)

            ' The folder is resolved against the process's current directory, not the executable's
            ' location, and is created only when it does not already exist.
            Dim EDICPFilePath As String = System.IO.Path.Combine(System.Environment.CurrentDirectory, BookName)
            If Not System.IO.Directory.Exists(EDICPFilePath) Then
                System.IO.Directory.CreateDirectory(EDICPFilePath)
            End If

            IO.File.WriteAllText(System.IO.Path.Combine(EDICPFilePath, $"CartaPorte_{IdComplementoCartaPorte}.xml"), XMLText)
        Catch ex As Exception
            ' The failure is wrapped with the method name, and the original exception is kept as
            ' InnerException so the mapping or IO error stays visible.
            Throw New Exception(String.Format("CreateEDIXMLFile: {0}", ex.Message), ex)
        End Try

    End Sub

    ''' <summary>
    ''' Convertir carta porte a EDITCP
    ''' </summary>
    ''' <param name="IdComplementoCartaPorte">
    ''' </param>
    ''' <returns></returns>
    Public Function CreateEDICCPByCCartaPorte(IdComplementoCartaPorte As Integer) As EDICartaPorteCore.EDICartaPorte

        Try
            Dim cp As EDICartaPorteCore.EDICartaPorte
            Dim CCartaPorte As CLS_ComplementoCartaPorte_Info = CreateDataSetCartaPorte(IdComplementoCartaPorte)
            ' A Nothing complement becomes an exception naming the id. The catch at the end wraps
            ' that exception again with the method name.
            If (CCartaPorte Is Nothing) Then
                Throw New Exception($"El Carta Porte con Id {IdComplementoCartaPorte} no existe, favor de verificar.")
            Else
                cp = New EDICartaPorteCore.EDICartaPorte() 'Documento raiz
            End If

            Dim InternacionalTransp As Boolean = CCartaPorte.TransporteInternacional
            Dim UbOrigen As New CLS_CartaPorteUbicacion_Info
            Dim UbDestino As New CLS_CartaPorteUbicacion_Info

            ' Selects the first destination not flagged Intermedio and the first origin, in list
            ' order. These two locations supply the header RFCs, names and countries, the
            ' departure time and contact address written on stops, and the sequences of the single
            ' Tramo.
            UbDestino = CCartaPorte.Ubicaciones _
                .Where(Function(t) t.TipoUbicacion = eTipoUbicacion.DESTINO And Not t.Intermedio).ElementAtOrDefault(0)
            UbOrigen = CCartaPorte.Ubicaciones _
                .Where(Function(t) t.TipoUbicacion = eTipoUbicacion.ORIGEN).ElementAtOrDefault(0)

            ' The header is filled only when both an origin and a destination were found.
            ' Otherwise cp keeps its constructor defaults, and the route below is still built.
            If (UbOrigen IsNot Nothing And UbDestino IsNot Nothing) Then

                With cp
                    ' Each value paired with a ...Specified = False follows the XmlSerializer
                    ' convention: the serializer omits that member, so the zero or Nothing
                    ' assigned here never appears in the output.
                    .IDContratante = 0
                    .IDContratanteSpecified = False
                    ' A new GUID is generated on every call, so exporting the same complement
                    ' twice produces two different identifiers.
                    .IdentificadorUUID = Guid.NewGuid().ToString()
                    .IDPagador = 0
                    .IDPagadorSpecified = False
                    .IDRemitente = 0
                    .IDRemitenteSpecified = False
                    .Instruccion = Nothing
                    .ReferenciaGuia = Nothing
                    ' The contracting party's RFC comes from the destination. The sender's name,
                    ' tax registration number, residence and RFC come from the origin.
                    .RFCContratante = UbDestino.RFC
                    .RFCPagador = Nothing
                    .SecuenciaEntradaOSalidaDelPais = 0
                    .SecuenciaEntradaOSalidaDelPaisSpecified = False
                    .S_DescripGuiaIdentificacion = 0
                    .S_DescripGuiaIdentificacionSpecified = False
                    .S_NombreRemitente = UbOrigen.Nombre
                    .S_NumRegIdTrib = UbOrigen.NumRegIdTrib
                    .S_PesoGuiaIdentificacion = 0
                    .S_PesoGuiaIdentificacionSpecified = False
                    ' Residence is parsed by enum name from the origin's string. When it is
                    ' Nothing it defaults to MEX, but the flag stays False, so nothing is
                    ' serialized. Enum.Parse throws for a name that Cat_Pais does not contain.
                    .S_ResidenciaFiscal = If(UbOrigen.ResidenciaFiscal IsNot Nothing, [Enum].Parse(GetType(Cat_Pais), UbOrigen.ResidenciaFiscal), Cat_Pais.MEX)
                    .S_ResidenciaFiscalSpecified = If(UbOrigen.ResidenciaFiscal IsNot Nothing, True, False)
                    .S_RFCRemitente = UbOrigen.RFC
                    .Version = 0

                    ' International shipments fill exactly one side. EntradaSalidaMercancia =
                    ' ENTRADA sets S_EntradaMerc, S_ViaEntrada and the entry flag; SALIDA sets the
                    ' exit equivalents; any other value leaves both sides unspecified. The
                    ' countries are parsed from the Pais names of the two selected addresses.
                    If InternacionalTransp Then
                        .S_EntradaMerc = If(CCartaPorte.EntradaSalidaMercancia <> eEntradaSalidaMercancia.ENTRADA, Nothing, [Enum].Parse(GetType(EDICartaPorteS_EntradaMerc), "Entrada"))
                        .S_EntradaMercSpecified = If(CCartaPorte.EntradaSalidaMercancia = eEntradaSalidaMercancia.ENTRADA, True, False)
                        .S_PaisDestino = [Enum].Parse(GetType(Cat_Pais), UbDestino.Domicilio.Pais)
                        .S_PaisDestinoSpecified = If(UbDestino.Domicilio.Pais IsNot Nothing, True, False)
                        .S_PaisOrigen = [Enum].Parse(GetType(Cat_Pais), UbOrigen.Domicilio.Pais)
                        .S_PaisOrigenSpecified = If(UbOrigen.Domicilio.Pais IsNot Nothing, True, False)
                        .S_SalidaMerc = If(CCartaPorte.EntradaSalidaMercancia <> eEntradaSalidaMercancia.SALIDA, Nothing, [Enum].Parse(GetType(EDICartaPorteS_SalidaMerc), "Salida"))
                        .S_SalidaMercSpecified = If(CCartaPorte.EntradaSalidaMercancia = eEntradaSalidaMercancia.SALIDA, True, False)
                        ' The Sí/No values are looked up by enum member name, so the accented
                        ' spelling must match the generated enum exactly.
                        .S_TranspInternac = [Enum].Parse(GetType(EDICartaPorteS_TranspInternac), "Sí")
                        .S_ViaEntrada = If(CCartaPorte.EntradaSalidaMercancia = eEntradaSalidaMercancia.ENTRADA, CCartaPorte.ViaEntradaSalida, Nothing)
                        .S_ViaSalida = If(CCartaPorte.EntradaSalidaMercancia = eEntradaSalidaMercancia.SALIDA, CCartaPorte.ViaEntradaSalida, Nothing)
                    Else
                        .S_TranspInternac = [Enum].Parse(GetType(EDICartaPorteS_TranspInternac), "No")
                    End If

                End With
            End If

            ' The route is created regardless of whether the header was filled. Route ID, tariff
            ' and instruction are left empty.
            cp.Ruta = New EDICartaPorteRuta()
            cp.Ruta.IDRuta = Nothing
            cp.Ruta.IDTarifaConvenio = Nothing
            cp.Ruta.Instruccion = Nothing
            ' These lists map a location ID to its stop sequence, stored as text because the type
            ' is SortedList(Of String, String). Being sorted by ID, they fix the order in which
            ' goods pick-up and delivery entries are generated later. Adding the same ID twice for
            ' one location type throws ArgumentException.
            Dim SortedUbicOrigen As New SortedList(Of String, String)
            Dim SortedUbicDestino As New SortedList(Of String, String)
            If (CCartaPorte.Ubicaciones IsNot Nothing) Then
                Dim PIntermedias As New List(Of EDICartaPorteRutaUbicacionParada)
                Dim UbiParada As EDICartaPorteRutaUbicacionParada
                ' Sequence numbers start at 1 and advance for every location, including those that
                ' are neither origin nor destination. Each number therefore equals the stop's
                ' position in UbicacionParada.
                Dim cont As Integer = 1
                For Each x In CCartaPorte.Ubicaciones
                    UbiParada = New EDICartaPorteRutaUbicacionParada
                    With UbiParada
                        .AccionRealizar = 0
                        .AccionRealizarSpecified = False
                        .DescripcionDeAccionRealizar = Nothing
                        .Instruccion = Nothing
                        ' DistanciaRecorrida is text and is converted implicitly. A Nothing or
                        ' empty value gives 0 with KMDelTramoSpecified False.
                        .KMDelTramo = If(String.IsNullOrEmpty(x.DistanciaRecorrida), 0, x.DistanciaRecorrida)
                        .KMDelTramoSpecified = If(String.IsNullOrEmpty(x.DistanciaRecorrida), False, True)
                        .Latitud = 0
                        .LatitudSpecified = False
                        .Longitud = 0
                        .LongitudSpecified = False
                        ' Only destinations receive an arrival time and only origins a departure
                        ' time; the other slot holds Date.MinValue, which DeleteXmlAttributes
                        ' strips by prefix. The departure time is read from UbOrigen, the selected
                        ' origin.
                        .S_FechaHoraLlegada = If(x.TipoUbicacion = eTipoUbicacion.DESTINO, x.FechaHora, Date.MinValue)
                        .S_FechaHoraSalida = If(x.TipoUbicacion = eTipoUbicacion.ORIGEN, UbOrigen.FechaHora, Date.MinValue)
                        ' The prefix records the location type for later readers: OR for origins
                        ' and DE for every other type. DeleteXmlAttributes and
                        ' CreateCCPByEDIXMLFile both decide by these two letters, so this format
                        ' must stay in step with both.
                        .S_IDUbicacion = If(x.TipoUbicacion = eTipoUbicacion.ORIGEN, "OR" & x.IDUbicacion, "DE" & x.IDUbicacion)
                        .S_NavegacionTrafico = x.NavegacionTrafico
                        .S_NavegacionTraficoSpecified = If(String.IsNullOrEmpty(x.NavegacionTrafico), False, True)
                        .S_NombreDestinatario = x.Nombre
                        .S_NombreEstacion = x.NombreEstacion
                        .S_NumEstacion = x.NumEstacion
                        .S_NumRegIdTrib = x.NumRegIdTrib
                        ' A missing residence becomes MEX with the flag False, the same rule the
                        ' header follows.
                        .S_ResidenciaFiscal = If(
                            String.IsNullOrEmpty(x.ResidenciaFiscal),
                            Cat_Pais.MEX,
                            [Enum].Parse(GetType(Cat_Pais), x.ResidenciaFiscal)
                        )
                        .S_ResidenciaFiscalSpecified = If(String.IsNullOrEmpty(x.ResidenciaFiscal), False, True)
                        .S_RFCDestinatario = x.RFC
                        .S_TipoEstacion = x.TipoEstacion
                        ' Only origins and destinations receive a Secuencia and enter the lookup
                        ' lists. The stored cont value later ties goods quantities and the Tramo
                        ' to their stops.
                        If (x.TipoUbicacion = eTipoUbicacion.ORIGEN) Then
                            SortedUbicOrigen.Add(x.IDUbicacion, cont)
                            .Secuencia = cont
                        ElseIf (x.TipoUbicacion = eTipoUbicacion.DESTINO) Then
                            SortedUbicDestino.Add(x.IDUbicacion, cont)
                            .Secuencia = cont
                        End If
                    End With

                    Dim DatosDomic = UbOrigen.Domicilio
                    UbiParada.DatoContacto = New EDICartaPorteCore.Domicilio
                    ' The contact address comes from UbOrigen's Domicilio through DatosDomicilio
                    ' with IsEDI True, which turns blank parts into Nothing and parses the country
                    ' into Cat_Pais. This result replaces the Domicilio created on the previous
                    ' line.
                    UbiParada.DatoContacto = DatosDomicilio(Nothing, Nothing, DatosDomic.Calle, DatosDomic.CodigoPostal, DatosDomic.Colonia, DatosDomic.Estado, DatosDomic.Localidad, DatosDomic.Municipio, DatosDomic.NumeroExterior, DatosDomic.NumeroInterior, DatosDomic.Pais, DatosDomic.Referencia, "", True)

                    PIntermedias.Add(UbiParada)
                    cont += 1
                Next
                ' The stops array is assigned once after the loop, in the same order as
                ' CCartaPorte.Ubicaciones.
                cp.Ruta.UbicacionParada = PIntermedias.ToArray
            End If
            ' Each goods item becomes one EDI Mercancia, carrying its dimensions, fiscal data and
            ' a per-stop pick-up and delivery breakdown.
            If CCartaPorte?.Mercancias IsNot Nothing Then
                Dim cont2 As Integer = 0
                Dim Mercancias As New List(Of EDICartaPorteRutaMercancia)
                Dim Series As New List(Of EDICartaPorteRutaMercanciaMercanciaUbicacionSeriesLotes)
                Dim unidadDimension As String = ""
                Dim dimLargo, dimAlto, dimAncho As Decimal

                For Each Mercancia As CLS_CartaPorteMercancia_Info In CCartaPorte.Mercancias
                    ' Dimension values are reset on every pass so one item's sizes never carry
                    ' over into the next.
                    unidadDimension = ""
                    dimLargo = 0
                    dimAlto = 0
                    dimAncho = 0
                    ' Dimensiones is read as three slash-separated parts: length, height, and
                    ' width with its unit attached. For "30/20/10cm" this gives largo 30, alto 20,
                    ' ancho 10 (digits only), and unit "cm" (the characters left by the first
                    ' pattern). Values of five characters or fewer are skipped and all three stay
                    ' 0.
                    If Not String.IsNullOrEmpty(Mercancia.Dimensiones) AndAlso Mercancia.Dimensiones.Length > 5 Then
                        unidadDimension = Regex.Replace(Mercancia.Dimensiones.Split("/"c).ElementAtOrDefault(2), "[^a-zA]", "")

                        dimLargo = Mercancia.Dimensiones.Split("/"c).ElementAtOrDefault(0)
                        dimAlto = Mercancia.Dimensiones.Split("/"c).ElementAtOrDefault(1)
                        dimAncho = Regex.Replace(Mercancia.Dimensiones.Split("/"c).ElementAtOrDefault(2), "[^0-9]", "")
                    End If

                    Dim EDIMercancia As New EDICartaPorteRutaMercancia
                    With EDIMercancia
                        .CodigoCliente = Nothing
                        .CodigoDUN = Nothing
                        ' The item key is written to CodigoEAN, and CreateCCPByEDIXMLFile reads it
                        ' back into Clave.
                        .CodigoEAN = Mercancia.Clave
                        .CodigoProveedor = Nothing
                        .DimensionAltura = dimAlto
                        ' Each dimension is marked Specified only when positive, so a missing or
                        ' zero size is omitted from the XML.
                        .DimensionAlturaSpecified = dimAlto > 0
                        .DimensionAncho = dimAncho
                        .DimensionAnchoSpecified = dimAncho > 0
                        .DimensionLargo = dimLargo
                        .DimensionLargoSpecified = dimLargo > 0
                        .S_BienesTransp = Mercancia.BienesTransportados
                        .S_ClaveSTCC = Mercancia.ClaveSTCC
                        .S_ClaveUnidad = Mercancia.ClaveUnidad
                        .S_CveMaterialPeligroso = Mercancia.CveMaterialPeligroso
                        .S_Descripcion = Mercancia.Descripcion
                        .S_DescripEmbalaje = Mercancia.DescripcionEmbalaje
                        .S_Embalaje = Mercancia.Embalaje
                        .S_FraccionArancelaria = Mercancia.FraccionArancelaria
                        ' The hazardous flag is written as the Sí/No enum, but its Specified flag
                        ' is True only for Sí, so non-hazardous items omit the attribute. On
                        ' import, MaterialPeligroso is taken from that Specified flag.
                        .S_MaterialPeligroso = If(Mercancia.MaterialPeligroso,
                        [Enum].Parse(GetType(EDICartaPorteRutaMercanciaS_MaterialPeligroso), "Sí"),
                        [Enum].Parse(GetType(EDICartaPorteRutaMercanciaS_MaterialPeligroso), "No")
                    )
                        .S_MaterialPeligrosoSpecified = CBool(If(Mercancia.MaterialPeligroso, 1, 0))
                        ' Currency is parsed by enum name from Mercancia.Moneda, and the flag is
                        ' False when the code is Nothing or empty.
                        .S_Moneda = [Enum].Parse(GetType(Cat_Moneda), Mercancia.Moneda)
                        .S_MonedaSpecified = CBool(If(String.IsNullOrEmpty(Mercancia.Moneda), 0, 1))
                        .S_Unidad = If(Not String.IsNullOrEmpty(Mercancia.Unidad), Mercancia.Unidad, Nothing)
                        ' The foreign-trade UUID is kept only when it has at least 10 characters;
                        ' shorter values become Nothing.
                        .S_UUIDComercioExt = (If(Not String.IsNullOrEmpty(Mercancia.UUIDComercioExterior) AndAlso
                            Mercancia.UUIDComercioExterior.Length >= 10,
                            Mercancia.UUIDComercioExterior, Nothing))
                        ' A value or weight of zero or less is written as 0.
                        .S_ValorMercancia = If(Mercancia.ValorMercancia > 0, Mercancia.ValorMercancia, 0)
                        .S_ValorMercanciaSpecified = If(String.IsNullOrEmpty(Mercancia.ValorMercancia), False, True)
                        .UnidadDimension = If(String.IsNullOrEmpty(unidadDimension), Nothing, unidadDimension)
                        .S_PesoEnKg = If(Mercancia.PesoEnKg > 0, Mercancia.PesoEnKg, Decimal.Zero)

                        ' Piece count and gross, net and tare weights are filled only when the
                        ' complement has maritime transport. CreateCCPByEDIXMLFile reads them back
                        ' only for TRANSPORTE_MARITIMO.
                        If CCartaPorte.Transporte.TransporteMaritimo IsNot Nothing Then
                            .S_NumPiezas = Convert.ToInt32(If(Mercancia.DetalleMercancia.NumPiezas > 0, Mercancia.DetalleMercancia.NumPiezas, Decimal.Zero))
                            .S_NumPiezasSpecified = If(String.IsNullOrEmpty(Mercancia.DetalleMercancia.NumPiezas), False, True)
                            .S_PesoBruto = If(Mercancia.DetalleMercancia.PesoBruto > 0, Mercancia.DetalleMercancia.PesoBruto, Decimal.Zero)
                            .S_PesoBrutoSpecified = If(String.IsNullOrEmpty(Mercancia.DetalleMercancia.PesoBruto), False, True)
                            .S_PesoNeto = If(Mercancia.DetalleMercancia.PesoNeto > 0, Mercancia.DetalleMercancia.PesoNeto, Decimal.Zero)
                            .S_PesoNetoSpecified = If(String.IsNullOrEmpty(Mercancia.DetalleMercancia.PesoNeto), False, True)
                            .S_PesoTara = If(Mercancia.DetalleMercancia.PesoTara > 0, Mercancia.DetalleMercancia.PesoTara, Decimal.Zero)
                            .S_PesoTaraSpecified = If(String.IsNullOrEmpty(Mercancia.DetalleMercancia.PesoTara), False, True)
                            .S_UnidadPeso = If(Not String.IsNullOrEmpty(Mercancia.DetalleMercancia.UnidadPeso), Mercancia.DetalleMercancia.UnidadPeso, Nothing)
                        End If
                    End With

                    ' For each origin, in ID order, one pick-up entry carries the full Cantidad,
                    ' and every destination then gets a delivery entry. cantTotal is a running
                    ' remainder shared by all origins: each destination subtracts the quantity
                    ' recorded for its origin/destination pair, and a destination with no record
                    ' receives the whole remainder. Example: Cantidad 10, D1 recorded 4, D2 with
                    ' no record. D1 delivers 4 (remainder 6) and D2 delivers 6, so deliveries
                    ' total the 10 picked up, which the import check on TotalAEntregar requires.
                    Dim SeriesUbic As New List(Of EDICartaPorteRutaMercanciaMercanciaUbicacion)
                    Dim SUbicacion As New EDICartaPorteRutaMercanciaMercanciaUbicacion
                    Dim cantTotal As Decimal = Mercancia.Cantidad
                    For Each UbiOrigen In SortedUbicOrigen
                        SUbicacion = New EDICartaPorteRutaMercanciaMercanciaUbicacion
                        With SUbicacion
                            .CantiadAEntregar = Decimal.Zero
                            .CantiadAEntregarSpecified = False
                            .CantidadARecoger = Mercancia.Cantidad
                            .CantidadARecogerSpecified = True
                            .Secuencia = UbiOrigen.Value
                        End With
                        SeriesUbic.Add(SUbicacion)
                        For Each UbiDestino In SortedUbicDestino
                            ' Takes the first quantity recorded for this origin/destination pair,
                            ' or 0 when no record exists.
                            Dim DisminuirCantRecoger = Mercancia.CantidadesTransportadas.Where(Function(t) t.IDDestino = UbiDestino.Key And UbiOrigen.Key = t.IDOrigen).Select(Function(s) s.CantidadTransporta).ElementAtOrDefault(0)
                            cantTotal -= DisminuirCantRecoger
                            SUbicacion = New EDICartaPorteRutaMercanciaMercanciaUbicacion
                            With SUbicacion
                                If (DisminuirCantRecoger = Decimal.Zero) Then
                                    .CantiadAEntregar = cantTotal
                                Else
                                    .CantiadAEntregar = DisminuirCantRecoger
                                End If
                                ' The delivery quantity is flagged only when something is
                                ' delivered or something remains. When both are 0, the entry is
                                ' still added but carries no quantity.
                                .CantiadAEntregarSpecified = If(DisminuirCantRecoger > 0 OrElse (cantTotal > 0), True, False)
                                .CantidadARecoger = Decimal.Zero
                                .CantidadARecogerSpecified = False
                                .Secuencia = UbiDestino.Value
                            End With
                            SeriesUbic.Add(SUbicacion)
                        Next
                    Next
                    ' Series and lot data: SerieLote is set to Nothing, and S_Pedimento takes the
                    ' first customs document when the Pedimentos list exists.
                    Dim ESerie As New EDICartaPorteRutaMercanciaMercanciaUbicacionSeriesLotes
                    With ESerie
                        .SerieLote = Nothing
                        If Mercancia?.Pedimentos IsNot Nothing Then
                            .S_Pedimento = Mercancia.Pedimentos(0).Pedimento
                        End If
                        .CantidadAEntregar = Decimal.Zero
                        .CantidadAEntregarSpecified = False
                        .CantidadARecoger = Decimal.Zero
                        .CantidadARecogerSpecified = False
                    End With
                    Mercancias.Add(EDIMercancia)
                    Series.Add(ESerie)
                    ' The goods array is rebuilt from the list on every pass. ToArray copies
                    ' references to the same EDIMercancia objects, so the MercanciaUbicacion
                    ' attached at index cont2 stays on that item through later rebuilds.
                    cp.Ruta.Mercancias = Mercancias.ToArray
                    cp.Ruta.Mercancias(cont2).MercanciaUbicacion = SeriesUbic.ToArray
                    If ESerie.SerieLote IsNot Nothing And ESerie.S_Pedimento IsNot Nothing Then
                        cp.Ruta.Mercancias(cont2).MercanciaUbicacion(cont2).SeriesLotes = Series.ToArray()
                    End If
                    ' cont2 always equals the index of the item just added, because it starts at 0
                    ' and grows by one per item.
                    cont2 += 1
                Next
            End If

            ' Exactly one Tramo is built. It links the sequences of the selected origin and
            ' destination, looked up by IDUbicacion in the sorted lists; a location missing from a
            ' list yields ElementAtOrDefault's default.
            Dim Tramos As New List(Of EDICartaPorteRutaTramoUnidadVehiculo)
            Dim Tramo As New EDICartaPorteRutaTramoUnidadVehiculo 'Tramos
            With Tramo
                .SecuenciaDestino = SortedUbicDestino.Where(Function(t) t.Key = UbDestino.IDUbicacion).Select(Function(s) s.Value).ElementAtOrDefault(0)
                .SecuenciaOrigen = SortedUbicOrigen.Where(Function(t) t.Key = UbOrigen.IDUbicacion).Select(Function(s) s.Value).ElementAtOrDefault(0)
                ' The transport key is omitted when it is empty or equals the literal compared
                ' here; otherwise it is copied unchanged.
                .S_CvesTransporte = If(
                    (String.IsNullOrEmpty(CCartaPorte.FiguraCveTransporte) OrElse CCartaPorte.FiguraCveTransporte = "05"),
                    Nothing,
                    CCartaPorte.FiguraCveTransporte
                )
            End With
            Tramos.Add(Tramo)
            cp.Ruta.TramoUnidadVehiculo = Tramos.ToArray()

            ' A single vehicle unit, typed Automotor here, receives the autotransport, maritime,
            ' insurance and figure data below. Later code always addresses it as
            ' UnidadesVehiculos(0).
            Dim UnidadesVehiculosTramo As New List(Of EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculo)
            Dim UnidadVehiculoUnico As New EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculo
            With UnidadVehiculoUnico
                .Tipo = EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoTipo.Automotor
                .IDUnidadVehiculo = Nothing
            End With
            'Agregar a la colección
            UnidadesVehiculosTramo.Add(UnidadVehiculoUnico)

            cp.Ruta.TramoUnidadVehiculo(0).UnidadesVehiculos = UnidadesVehiculosTramo.ToArray()
            If (CCartaPorte.Transporte?.AutotransporteFederal IsNot Nothing) Then
                Dim AutotrasporteUnidad As New EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoAutotransporteFederal
                Dim AutotrasporteCCP = CCartaPorte.Transporte.AutotransporteFederal
                Dim Seguros As New EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoSeguros
                With AutotrasporteUnidad
                    ' The model year is converted to Int32, and any value that is not positive
                    ' becomes 0.
                    .S_AnioModeloVM = Convert.ToInt32(If(AutotrasporteCCP.AnioModeloVM > 0, AutotrasporteCCP.AnioModeloVM, Decimal.Zero))
                    .S_ConfigVehicular = AutotrasporteCCP.ConfigVehicular

                    ' The transport part is taken from the first owner's first ParteTransporte. A
                    ' missing link anywhere in that chain gives Nothing. The maritime unit and the
                    ' trailer read the same chain.
                    .S_ParteTransporte = If(CCartaPorte.FiguraTransporte.Propietarios Is Nothing OrElse
                                            CCartaPorte.FiguraTransporte?.Propietarios(0).PartesTransporte Is Nothing OrElse
                                            CCartaPorte.FiguraTransporte?.Propietarios(0).PartesTransporte(0)?.ParteTransporte Is Nothing, Nothing,
                                            CCartaPorte.FiguraTransporte?.Propietarios(0)?.PartesTransporte(0)?.ParteTransporte)

                    ' When PermisoSCT equals the literal code compared here (ignoring case and
                    ' surrounding spaces) and no permit number is given, a fixed text takes the
                    ' number's place. SetMediosTransporte applies the same rule on import.
                    If (AutotrasporteCCP.PermisoSCT.Trim.Equals("TPXX00", StringComparison.OrdinalIgnoreCase) AndAlso
                        String.IsNullOrWhiteSpace(AutotrasporteCCP.NumPermisoSCT)) Then
                        .S_NumPermisoSCT = "Permiso no contemplado en el catálogo"
                    Else
                        .S_NumPermisoSCT = AutotrasporteCCP.NumPermisoSCT
                    End If

                    .S_PermSCT = AutotrasporteCCP.PermisoSCT
                    .S_PlacaVM = AutotrasporteCCP.PlacaVM
                End With
                ' Insurer names and policy numbers are copied as they are. The premium is marked
                ' Specified only when it is greater than zero.
                With Seguros
                    .S_AseguraCarga = CCartaPorte.Transporte.AutotransporteFederal.AseguraCarga
                    .S_AseguraMedAmbiente = CCartaPorte.Transporte.AutotransporteFederal.AseguraMedAmbiente
                    .S_AseguraRespCivil = CCartaPorte.Transporte.AutotransporteFederal.AseguraRespCivil
                    .S_PolizaCarga = CCartaPorte.Transporte.AutotransporteFederal.PolizaCarga
                    .S_PolizaMedAmbiente = CCartaPorte.Transporte.AutotransporteFederal.PolizaMedAmbiente
                    .S_PolizaRespCivil = CCartaPorte.Transporte.AutotransporteFederal.PolizaRespCivil
                    .S_PrimaSeguro = CCartaPorte.Transporte.AutotransporteFederal.PrimaSeguro
                    .S_PrimaSeguroSpecified = If(CCartaPorte.Transporte.AutotransporteFederal.PrimaSeguro > Decimal.Zero, True, False)
                End With

                cp.Ruta.TramoUnidadVehiculo(0).UnidadesVehiculos(0).Seguros = Seguros
                cp.Ruta.TramoUnidadVehiculo(0).UnidadesVehiculos(0).AutotransporteFederal = AutotrasporteUnidad
            End If

            ' The maritime data goes onto the same single vehicle unit. The year is converted with
            ' Convert.ToInt32, and its flag, like those for draft, length and beam, reflects only
            ' whether the source value is empty.
            If (CCartaPorte.Transporte?.TransporteMaritimo IsNot Nothing) Then
                Dim Tmaritimo As CLS_CartaPorteTransporteMaritimo_Info = CCartaPorte.Transporte.TransporteMaritimo
                Dim Seguros As New EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoSeguros
                Dim TransporteMaritimo As New EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoTransporteMaritimo

                With TransporteMaritimo
                    .S_AnioEmbarcacion = Convert.ToInt32(Tmaritimo.AnioEmbarcacion)
                    .S_AnioEmbarcacionSpecified = If(String.IsNullOrEmpty(Tmaritimo.AnioEmbarcacion), False, True)
                    .S_Calado = Tmaritimo.Calado
                    .S_CaladoSpecified = If(String.IsNullOrEmpty(Tmaritimo.Calado), False, True)
                    .S_Eslora = Tmaritimo.Eslora
                    .S_EsloraSpecified = If(String.IsNullOrEmpty(Tmaritimo.Eslora), False, True)
                    .S_LineaNaviera = Tmaritimo.LineaNaviera
                    .S_Manga = Tmaritimo.Manga
                    .S_MangaSpecified = If(String.IsNullOrEmpty(Tmaritimo.Manga), False, True)
                    .S_Matricula = Tmaritimo.Matricula
                    .S_NacionalidadEmbarc = [Enum].Parse(GetType(Cat_Pais), Tmaritimo.NacionalidadEmbarcacion)
                    .S_NombreAgenteNaviero = Tmaritimo.NombreAgenteNaviero
                    .S_NombreEmbarc = Tmaritimo.NombreEmbarcacion
                    .S_NumAutorizacionNaviero = Tmaritimo.NumAutorizacionNaviero
                    .S_NumCertITC = Tmaritimo.NumeroCertificadoITC
                    .S_NumConocEmbarc = Tmaritimo.NumConocimientoEmbarque
                    .S_NumeroOMI = Tmaritimo.NumeroOMI
                    .S_NumPermisoSCT = Tmaritimo.NumPermisoSCT
                    .S_NumViaje = Tmaritimo.NumViaje
                    .S_ParteTransporte = If(CCartaPorte.FiguraTransporte.Propietarios IsNot Nothing AndAlso CCartaPorte.FiguraTransporte.Propietarios(0).PartesTransporte IsNot Nothing, CCartaPorte.FiguraTransporte.Propietarios(0).PartesTransporte(0).ParteTransporte, Nothing)
                    .S_PermSCT = Tmaritimo.PermisoSCT
                    ' An empty TipoCarga falls back to MERCANCIA_GENERAL; otherwise it is parsed
                    ' by enum name, as the nationality is above.
                    .S_TipoCarga = If(Not String.IsNullOrEmpty(Tmaritimo.TipoCarga), [Enum].Parse(GetType(Cat_ClaveTipoCarga), Tmaritimo.TipoCarga), Cat_ClaveTipoCarga.MERCANCIA_GENERAL)
                    .S_TipoEmbarcacion = Tmaritimo.TipoEmbarcacion
                    .S_UnidadesDeArqBruto = Tmaritimo.UnidadesArqueoBruto

                End With

                cp.Ruta.TramoUnidadVehiculo(0).UnidadesVehiculos(0).TransporteMaritimo = TransporteMaritimo
            End If

            ' Figures are built from FiguraTransporte by SetFigurasTransporteEDI, in Operadores,
            ' Propietarios, Arrendatarios, Notificados order. A Nothing FiguraTransporte ends the
            ' export with that helper's wrapped exception.
            cp.Ruta.TramoUnidadVehiculo(0).UnidadesVehiculos(0).TipoFigura = SetFigurasTransporteEDI(CCartaPorte.FiguraTransporte).ToArray()

            ' Only the first trailer is exported, as one entry of type Remolque carrying its
            ' subtype and plate, regardless of how many trailers the list holds.
            If (CCartaPorte.Transporte?.AutotransporteFederal?.Remolques?.Count > 0) Then
                Dim RemolquesEDI As New List(Of EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcaza)
                Dim RemCont As New EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcaza
                With RemCont
                    .IDUnidad = Nothing
                    .Tipo = EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcazaTipo.Remolque
                    .S_ParteTransporte = If(CCartaPorte.FiguraTransporte?.Propietarios Is Nothing OrElse CCartaPorte.FiguraTransporte?.Propietarios(0)?.PartesTransporte Is Nothing, Nothing, CCartaPorte.FiguraTransporte?.Propietarios(0)?.PartesTransporte(0)?.ParteTransporte)
                End With
                RemolquesEDI.Add(RemCont)
                cp.Ruta.TramoUnidadVehiculo(0).RemolquesContenedores = RemolquesEDI.ToArray()
                Dim RemolqueEDI As New EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcazaRemolqueAutoTransporteFederal
                Dim cont As Integer = 0
                With RemolqueEDI
                    .S_SubTipoRem = CCartaPorte.Transporte.AutotransporteFederal.Remolques(0).SubTipoRemolque
                    .S_Placa = CCartaPorte.Transporte.AutotransporteFederal.Remolques(0).Placa
                End With
                cp.Ruta.TramoUnidadVehiculo(0).RemolquesContenedores(0).RemolqueAutoTransporteFederal = RemolqueEDI
            End If

            ' The maritime block assigns a new array with a single container entry to
            ' RemolquesContenedores, replacing any trailer array set above. Only the first
            ' container's registration, seal and type are read.
            If (CCartaPorte.Transporte?.TransporteMaritimo IsNot Nothing) Then
                Dim EDIBarcaza As New EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcazaBarcazaMaritimo
                Dim RemolquesEDI As New List(Of EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcaza)
                EDIBarcaza.Matricula = Nothing

                EDIBarcaza.ContenedorMaritimo = New EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcazaBarcazaMaritimoContenedorMaritimo

                RemolquesEDI.Add(New EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcaza)
                cp.Ruta.TramoUnidadVehiculo(0).RemolquesContenedores = RemolquesEDI.ToArray()
                With EDIBarcaza.ContenedorMaritimo
                    .S_MatriculaContenedor = CCartaPorte.Transporte.TransporteMaritimo.Contenedores(0).MatriculaContenedor
                    .S_NumPrecinto = CCartaPorte.Transporte.TransporteMaritimo.Contenedores(0).NumPrecinto
                    .S_TipoContenedor = CCartaPorte.Transporte.TransporteMaritimo.Contenedores(0).TipoContenedor
                End With

                cp.Ruta.TramoUnidadVehiculo(0).RemolquesContenedores(0).BarcazaMaritimo = EDIBarcaza
            End If

            ' On success the fully built model is returned. Any failure above is wrapped with the
            ' method name and the original exception.
            Return cp
        Catch ex As Exception
            Throw New Exception(String.Format("CreateEDICCPByCCartaPorte: {0}", ex.Message), ex)
        End Try


    End Function

#End Region

    ''' <summary>
    ''' Función para limpiar el XML que se genera por el programa EDI.           
    ''' </summary>
    ''' <param name="EDIXML"></param>
    ''' <returns></returns>
    Public Shared Function DeleteXmlAttributes(EDIXML As String) As String
        ' Works on serialized text: the text is parsed into an XmlDocument, each UbicacionParada
        ' element is edited according to its S_IDUbicacion prefix, and the document's InnerXml is
        ' returned. A Nothing, empty or whitespace input returns Nothing without parsing.
        Dim XMLLimpio As String
        If Not String.IsNullOrWhiteSpace(EDIXML) Then
            ' The text is re-encoded as UTF-8 bytes so XmlDocument.Load can read it from a stream.
            Using stMemory = New System.IO.MemoryStream(Encoding.UTF8.GetBytes(EDIXML))
                Dim XmlDocument As New XmlDocument
                XmlDocument.Load(stMemory)

                Dim NodeList = XmlDocument.GetElementsByTagName("UbicacionParada")
                For Each item As XmlNode In NodeList
                    Dim NodeFromAttributes = item.Attributes.GetNamedItem("S_IDUbicacion")
                    ' Origins (ID containing "OR") lose their arrival time and distance, and stops
                    ' with "DE" lose their departure time; these are the placeholders written by
                    ' CreateEDICCPByCCartaPorte. The OR test runs first, so an ID containing both
                    ' strings is treated as an origin.
                    If (NodeFromAttributes.Value.Contains("OR")) Then
                        item.Attributes.RemoveNamedItem("S_FechaHoraLlegada")
                        item.Attributes.RemoveNamedItem("KMDelTramo")
                    ElseIf (NodeFromAttributes.Value.Contains("DE")) Then
                        item.Attributes.RemoveNamedItem("S_FechaHoraSalida")
                    End If
                Next

                XMLLimpio = XmlDocument.InnerXml()
            End Using

            Return XMLLimpio
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Sobrecarga para leer archivos y borrar atributos vacios
    ''' </summary>
    ''' <param name="EDIXMLFileInfo"></param>
    Public Shared Sub DeleteXmlAttributes(EDIXMLFileInfo As IO.FileInfo)
        ' Rewrites the file in place: it is read as UTF-8, passed through the string overload, and
        ' written back. A file that does not exist is left untouched.
        If EDIXMLFileInfo.Exists = True Then
            Dim XmlText As String = IO.File.ReadAllText(EDIXMLFileInfo.FullName, Encoding.UTF8)
            XmlText = DeleteXmlAttributes(XmlText)
            IO.File.WriteAllText(EDIXMLFileInfo.FullName, XmlText)
        End If
    End Sub

#Region "CreateCCPByEDICP"
    Private Function SetFigurasTransporteEDI(Figura As CLS_ComplementoCartaPorte_Info.CLS_FiguraTransporte_Info) As List(Of EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoTipoFigura)
        ' Flattens the four figure lists into one EDI list, tagging each entry with S_TipoFigura 1
        ' for Operadores, 2 for Propietarios, 3 for Arrendatarios and 4 for Notificados.
        ' SetFigurasTransporteCCP uses the same codes to split them apart again.
        Try
            Dim FigurasEDIDestinatarios As New List(Of EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoTipoFigura)

            ' A Nothing list is skipped, so the result can be empty but is never Nothing.
            If Figura.Operadores IsNot Nothing Then
                Dim FigurasEDIOperador As New EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoTipoFigura
                For Each x In Figura.Operadores
                    FigurasEDIOperador = New EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoTipoFigura
                    With FigurasEDIOperador
                        .S_NombreFigura = x.Nombre
                        .S_NumRegIdTribFigura = x.NumRegIdTrib
                        ' Residence is written only for foreign figures: the Specified flag
                        ' mirrors Extranjero, and the value is assigned only when Extranjero is
                        ' True.
                        .S_ResidenciaFiscalFiguraSpecified = x.Extranjero
                        .S_RFCFigura = x.RFC
                        .S_TipoFigura = 1
                        ' NumLicencia is set for Operadores only; the other three groups carry no
                        ' licence.
                        .S_NumLicencia = x.NumLicencia


                        If x.Extranjero Then .S_ResidenciaFiscalFigura = x.ResidenciaFiscal
                    End With

                    Dim DatosDomic As CLS_Domicilio_Info = x.Domicilio
                    ' A figure without a Domicilio gets no DatoContacto. Otherwise DatosDomicilio
                    ' builds an EDI address, and its empty contact, e-mail and phone arguments
                    ' become Nothing.
                    FigurasEDIOperador.DatoContacto = If(DatosDomic IsNot Nothing,
                    DatosDomicilio("", "", DatosDomic.Calle, DatosDomic.CodigoPostal, DatosDomic.Colonia, DatosDomic.Estado, DatosDomic.Localidad, DatosDomic.Municipio, DatosDomic.NumeroExterior,
                    DatosDomic.NumeroInterior, DatosDomic.Pais, DatosDomic.Referencia, "", True), Nothing)

                    FigurasEDIDestinatarios.Add(FigurasEDIOperador)
                Next
            End If
            If Figura.Propietarios IsNot Nothing Then
                Dim FigurasEDIPropietario As New EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoTipoFigura
                For Each x In Figura.Propietarios
                    FigurasEDIPropietario = New EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoTipoFigura
                    With FigurasEDIPropietario
                        .S_NombreFigura = x.Nombre
                        .S_NumRegIdTribFigura = x.NumRegIdTrib
                        .S_ResidenciaFiscalFiguraSpecified = x.Extranjero
                        .S_RFCFigura = x.RFC
                        .S_TipoFigura = 2
                        If x.Extranjero Then .S_ResidenciaFiscalFigura = x.ResidenciaFiscal
                    End With
                    Dim DatosDomic As CLS_Domicilio_Info = x.Domicilio
                    FigurasEDIPropietario.DatoContacto = If(DatosDomic IsNot Nothing,
                    DatosDomicilio("", "", DatosDomic.Calle, DatosDomic.CodigoPostal, DatosDomic.Colonia, DatosDomic.Estado, DatosDomic.Localidad, DatosDomic.Municipio, DatosDomic.NumeroExterior,
                    DatosDomic.NumeroInterior, DatosDomic.Pais, DatosDomic.Referencia, "", True), Nothing)

                    FigurasEDIDestinatarios.Add(FigurasEDIPropietario)
                Next
            End If
            If Figura.Arrendatarios IsNot Nothing Then
                Dim FigurasEDIArrendatarios As New EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoTipoFigura
                For Each x In Figura.Arrendatarios
                    FigurasEDIArrendatarios = New EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoTipoFigura
                    With FigurasEDIArrendatarios
                        .S_NombreFigura = x.Nombre
                        .S_NumRegIdTribFigura = x.NumRegIdTrib
                        .S_ResidenciaFiscalFiguraSpecified = x.Extranjero
                        .S_RFCFigura = x.RFC
                        .S_TipoFigura = 3

                        If x.Extranjero Then .S_ResidenciaFiscalFigura = x.ResidenciaFiscal
                    End With
                    Dim DatosDomic As CLS_Domicilio_Info = x.Domicilio
                    FigurasEDIArrendatarios.DatoContacto = If(DatosDomic IsNot Nothing,
                    DatosDomicilio("", "", DatosDomic.Calle, DatosDomic.CodigoPostal, DatosDomic.Colonia, DatosDomic.Estado, DatosDomic.Localidad, DatosDomic.Municipio, DatosDomic.NumeroExterior,
                    DatosDomic.NumeroInterior, DatosDomic.Pais, DatosDomic.Referencia, "", True), Nothing)

                    FigurasEDIDestinatarios.Add(FigurasEDIArrendatarios)
                Next
            End If

            If Figura.Notificados IsNot Nothing Then
                Dim FigurasEDINotificados As New EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoTipoFigura
                For Each x In Figura.Notificados
                    FigurasEDINotificados = New EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoTipoFigura
                    With FigurasEDINotificados
                        .S_NombreFigura = x.Nombre
                        .S_NumRegIdTribFigura = x.NumRegIdTrib
                        .S_ResidenciaFiscalFiguraSpecified = x.Extranjero
                        .S_RFCFigura = x.RFC
                        .S_TipoFigura = 4
                        If x.Extranjero Then .S_ResidenciaFiscalFigura = x.ResidenciaFiscal
                    End With
                    Dim DatosDomic As CLS_Domicilio_Info = x.Domicilio
                    FigurasEDINotificados.DatoContacto = If(DatosDomic IsNot Nothing,
                    DatosDomicilio("", "", DatosDomic.Calle, DatosDomic.CodigoPostal, DatosDomic.Colonia, DatosDomic.Estado, DatosDomic.Localidad, DatosDomic.Municipio, DatosDomic.NumeroExterior,
                                   DatosDomic.NumeroInterior, DatosDomic.Pais, DatosDomic.Referencia, "", True), Nothing)

                    FigurasEDIDestinatarios.Add(FigurasEDINotificados)
                Next
            End If

            Return FigurasEDIDestinatarios


        Catch ex As Exception
            ' Errors are prefixed with "FiguraTransporte:", and that prefix is what appears inside
            ' the outer CreateEDICCPByCCartaPorte message.
            Throw New Exception(String.Format("FiguraTransporte: {0}", ex.Message), ex)
        End Try
    End Function

    ''' <summary>
    ''' File-based import without saving: the whole file is read as text and parsed, empty
    ''' attributes are stripped, and the XmlDocument overload does the mapping. Errors are wrapped
    ''' with the method name.
    ''' </summary>
    Public Function CreateCCPByEDIXMLFile(EDICPXMLPath As String) As CLS_ComplementoCartaPorte_Info
        Try
            Dim ComplementoCartaPorte As CLS_ComplementoCartaPorte_Info
            Dim EDICPXML As New XmlDocument
            Dim EDICPLines = System.IO.File.ReadAllText(EDICPXMLPath)
            EDICPXML.LoadXml(EDICPLines)

            ComplementoCartaPorte = CreateCCPByEDIXMLFile(DeleteEmptyAttributes(EDICPXML))

            Return ComplementoCartaPorte
        Catch ex As Exception
            Throw New Exception(String.Format("CreateCCPByEDIXMLFile: {0}", ex.Message), ex)
        End Try

    End Function

    ''' <summary>
    ''' Path overload of the saving import. XmlDocument.Load reads the file, and the XmlDocument
    ''' overload does the rest.
    ''' </summary>
    Public Function InsertCCartaPorteByEDI(EDICPXMLPath As String) As CLS_EDICartaPorte_Info
        Try
            Dim EDICPXML As New XmlDocument
            EDICPXML.Load(EDICPXMLPath)

            Dim EntityEDICartaPorte As CLS_EDICartaPorte_Info = InsertCCartaPorteByEDI(EDICPXML)

            Return EntityEDICartaPorte
        Catch ex As Exception
            Throw New Exception(String.Format("InsertCCartaPorteByEDI: {0}", ex.Message), ex)
        End Try

    End Function

    Public Function InsertCCartaPorteByEDI(EDICPXML As XmlDocument) As CLS_EDICartaPorte_Info
        Try
            ' Order matters here. Empty attributes are removed in place first, and the same
            ' cleaned document then feeds both the complement mapping and the header entity, so
            ' the XML stored on the entity excludes the removed attributes.
            Dim EDICPXMLClear = DeleteEmptyAttributes(EDICPXML)
            Dim Complemento As CLS_ComplementoCartaPorte_Info = CreateCCPByEDIXMLFile(EDICPXMLClear)
            ' The header entity is built from the cleaned InnerXml, which the string overload of
            ' SetDataEntityEDICartaPorte parses again.
            Dim EntityEDICartaPorte As CLS_EDICartaPorte_Info = SetDataEntityEDICartaPorte(EDICPXMLClear.InnerXml)
            ' SaveComplementoCartaPorte returns 0 when the complement is Nothing, because that
            ' Integer function then ends without a Return. That 0 becomes CartaPorteId.
            Dim ComplementoId = SaveComplementoCartaPorte(Complemento, EntityEDICartaPorte)
            EntityEDICartaPorte.CartaPorteId = ComplementoId
            Return EntityEDICartaPorte

        Catch ex As Exception
            Throw New Exception(String.Format("InsertCCartaPorteByEDI: {0}", ex.Message), ex)
        End Try

    End Function

    Public Shared Function DeleteEmptyAttributes(xdoc As Xml.XmlDocument) As Xml.XmlDocument
        ' Modifies the given document and returns the same instance. Only the first element named
        ' BookName and every element named UbicacionParada, Mercancia, MercanciaUbicacion,
        ' seguros, DatoContacto or TipoFigura is cleaned, and names are matched case-sensitively.
        Try
            Dim BookNamesNodeList As XmlNodeList
            'DeleteEmpty BookName
            BookNamesNodeList = xdoc.GetElementsByTagName(BookName)
            Dim MainBookName As XmlNode = BookNamesNodeList.Item(0)
            If Not (MainBookName Is Nothing) Then
                Dim countMainBook As Integer = MainBookName.Attributes.Count
                ' Attributes are walked by index. After a removal, the next attribute moves into
                ' the current slot, so i is stepped back to read that slot again. The For bound
                ' stays at the original count, so the check below ends the loop once i reaches the
                ' reduced count. Example with a, b="" and c: i=1 keeps a; i=2 removes b and drops
                ' back to 1; the loop then moves to i=2 and reads c; 2 equals the new count of 2,
                ' so the loop exits.
                For i As Integer = 1 To countMainBook
                    'Os recorremos
                    Dim attrMainBook As XmlAttribute = MainBookName.Attributes.Item(i - 1)
                    ' XmlNamedNodeMap.Item returns Nothing for an index past the end, and this
                    ' check skips such entries.
                    If Not attrMainBook Is Nothing Then
                        If attrMainBook.Value = "" Then
                            MainBookName.Attributes.RemoveNamedItem(attrMainBook.Name)
                            i -= 1
                        End If
                    End If
                    If i = MainBookName.Attributes.Count Then Exit For
                Next
            End If
            'DeleteEmpty UbicacionParada
            BookNamesNodeList = xdoc.GetElementsByTagName("UbicacionParada")
            For Each UbicParada As XmlNode In BookNamesNodeList
                Dim count As Integer = UbicParada.Attributes.Count
                ' Same removal walk, but without the early exit. Once removals shrink the
                ' collection, the last iterations index past the end, where Item returns Nothing
                ' and the Nothing check skips them.
                For i As Integer = 1 To count
                    'Os recorremos
                    Dim attr As XmlAttribute = UbicParada.Attributes.Item(i - 1)
                    If Not attr Is Nothing Then
                        If attr.Value = "" Then
                            UbicParada.Attributes.RemoveNamedItem(attr.Name)
                            i -= 1
                        End If
                    End If
                Next
            Next
            'DeleteEmpty Mercancia
            BookNamesNodeList = xdoc.GetElementsByTagName("Mercancia")
            For Each node As XmlNode In BookNamesNodeList
                Dim count As Integer = node.Attributes.Count
                For i As Integer = 1 To count
                    'Os recorremos
                    Dim attr As XmlAttribute = node.Attributes.Item(i - 1)
                    If Not attr Is Nothing Then
                        If attr.Value = "" Then
                            node.Attributes.RemoveNamedItem(attr.Name)
                            i -= 1
                        End If
                    End If
                    If i = node.Attributes.Count Then Exit For
                Next
            Next
            'DeleteEmpty MercanciaUbicacion
            BookNamesNodeList = xdoc.GetElementsByTagName("MercanciaUbicacion")
            For Each node As XmlNode In BookNamesNodeList
                Dim count As Integer = node.Attributes.Count
                For i As Integer = 1 To count
                    'Os recorremos
                    Dim attr As XmlAttribute = node.Attributes.Item(i - 1)
                    If Not attr Is Nothing Then
                        If attr?.Value = "" Then
                            node.Attributes.RemoveNamedItem(attr.Name)
                            i -= 1
                        End If
                    End If
                    If i = node.Attributes.Count Then Exit For
                Next
            Next

            'DeleteEmpty seguros
            BookNamesNodeList = xdoc.GetElementsByTagName("seguros")
            For Each node As XmlNode In BookNamesNodeList
                Dim count As Integer = node.Attributes.Count
                For i As Integer = 1 To count
                    'Os recorremos
                    Dim attr As XmlAttribute = node.Attributes.Item(i - 1)
                    If Not attr Is Nothing Then
                        If attr.Value = "" Then
                            node.Attributes.RemoveNamedItem(attr.Name)
                            i -= 1
                        End If
                    End If
                    If i = node.Attributes.Count Then Exit For
                Next
            Next

            'DeleteEmpty Datos Contacto
            BookNamesNodeList = xdoc.GetElementsByTagName("DatoContacto")
            For Each node As XmlNode In BookNamesNodeList
                Dim count As Integer = node.Attributes.Count
                For i As Integer = 1 To count
                    'Os recorremos
                    Dim attr As XmlAttribute = node.Attributes.Item(i - 1)
                    If Not attr Is Nothing Then
                        If attr.Value = "" Then
                            node.Attributes.RemoveNamedItem(attr.Name)
                            i -= 1
                        End If
                    End If
                    If i = node.Attributes.Count Then Exit For
                Next
            Next
            'DeleteEmpty FiguraTransporte
            BookNamesNodeList = xdoc.GetElementsByTagName("TipoFigura")
            For Each node As XmlNode In BookNamesNodeList
                Dim count As Integer = node.Attributes.Count
                For i As Integer = 1 To count
                    'Os recorremos
                    Dim attr As XmlAttribute = node.Attributes.Item(i - 1)
                    If Not attr Is Nothing Then
                        If attr.Value = "" Then
                            node.Attributes.RemoveNamedItem(attr.Name)
                            i -= 1
                        End If
                    End If
                    If i = node.Attributes.Count Then Exit For
                Next
            Next
            ' The same document instance that was passed in is returned, now without the empty
            ' attributes.
            Return xdoc
        Catch ex As Exception
            Throw New Exception(String.Format("DeleteEmptyAttributes: {0}", ex.Message), ex)
        End Try
    End Function

    Public Function CreateCCPByEDIXMLFile(EDICPXML As System.Xml.XmlDocument) As CLS_ComplementoCartaPorte_Info

        Try
            ' The EDI library deserializes the document, and a Nothing result makes the method
            ' return Nothing.
            Dim EDICartaPorte As EDICartaPorteCore.EDICartaPorte = EDICartaPorteCore.Funciones.FuncionesEDICP.Deserialize(EDICPXML)
            Dim ComplementoCartaPorte = New CLS_ComplementoCartaPorte_Info

            Dim DistRecorrida As New List(Of String)

            If EDICartaPorte Is Nothing Then Return Nothing

            ' The header summary (weights, distance, transport type) and the goods are built only
            ' when the route has goods. Otherwise only stops, figures and transport means are
            ' mapped.
            If EDICartaPorte.Ruta.Mercancias IsNot Nothing Then
                Dim PesoBrutoT As Decimal = Decimal.Zero
                Dim PesoNetoT As Decimal = Decimal.Zero
                ' The shipment counts as international unless S_TranspInternac is present and
                ' equals No, so a missing value is treated as international. The Boolean is built
                ' from the integers 0 and 1.
                Dim TransInternacionalBool As Boolean = If(Not String.IsNullOrEmpty(EDICartaPorte.S_TranspInternac) AndAlso EDICartaPorte.S_TranspInternac = EDICartaPorteS_TranspInternac.No, 0, 1)

                Dim PaisOrigenDestino As String = Nothing
                If TransInternacionalBool Then
                    Dim StringDestino As String = [Enum].GetName(GetType(Cat_Pais), EDICartaPorte.S_PaisDestino)
                    Dim StringOrigen As String = [Enum].GetName(GetType(Cat_Pais), EDICartaPorte.S_PaisOrigen)
                    ' PaisOrigenDestino prefers the destination country's enum name, then the
                    ' origin's, then an empty string.
                    PaisOrigenDestino = If(String.IsNullOrEmpty(StringDestino), If(String.IsNullOrEmpty(StringOrigen), "", StringOrigen), StringDestino)
                End If

                ' The gross total sums each item's S_PesoEnKg and the net total sums S_PesoNeto.
                ' For files produced by CreateEDICCPByCCartaPorte, S_PesoNeto is filled only for
                ' maritime shipments.
                For Each x In EDICartaPorte.Ruta.Mercancias
                    PesoBrutoT += x.S_PesoEnKg
                    PesoNetoT += x.S_PesoNeto
                Next

                ' The summary is built only when the first Tramo has a vehicle list. A route
                ' without stops makes the whole import return Nothing.
                If EDICartaPorte.Ruta.TramoUnidadVehiculo(0)?.UnidadesVehiculos IsNot Nothing Then
                    'Calcular distancia total
                    If EDICartaPorte.Ruta.UbicacionParada Is Nothing Then Return Nothing
                    ' Total distance sums KMDelTramo over stops whose ID contains "DE". For
                    ' example, destinations with 120 and 80 give 200. Origin distances, which are
                    ' removed on export, are not counted.
                    Dim TotDistanciaRecorrida = EDICartaPorte.Ruta.UbicacionParada.Where(Function(t) t.S_IDUbicacion.Contains("DE")).ToList.Sum(Function(e) e?.KMDelTramo).Value
                    Dim TotMercancias = EDICartaPorte.Ruta.Mercancias?.Count
                    ' The transport type comes from the first unit's Tipo: Automotor gives
                    ' TRANSPORTE_AUTOTRANSPORTE, Maritimo gives TRANSPORTE_MARITIMO, and any other
                    ' value gives TRANSPORTE_AEREO.
                    Dim TipoTransporte As eTipoTransporte = If(EDICartaPorte.Ruta.TramoUnidadVehiculo(0).UnidadesVehiculos(0).Tipo = EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoTipo.Automotor, eTipoTransporte.TRANSPORTE_AUTOTRANSPORTE, If(EDICartaPorte.Ruta.TramoUnidadVehiculo(0).UnidadesVehiculos(0).Tipo = EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoTipo.Maritimo, eTipoTransporte.TRANSPORTE_MARITIMO, eTipoTransporte.TRANSPORTE_AEREO))

                    With ComplementoCartaPorte
                        ' FiguraCveTransporte is "0" followed by the enum's integer value, so a
                        ' value of 1 would give "01".
                        .FiguraCveTransporte = "0" & CStr(CInt(TipoTransporte))
                        .PesoBrutoTotal = PesoBrutoT
                        .PesoNetoTotal = PesoNetoT
                        .TotalDistanciaRecorrida = If(TotDistanciaRecorrida > Decimal.Zero, TotDistanciaRecorrida, 0)
                        ' The weight unit and the version are fixed literals and are not read from
                        ' the file.
                        .UnidadPeso = "KGM"
                        .PaisOrigenDestino = PaisOrigenDestino
                        .TipoTransporte = TipoTransporte
                        .Version = "2.0"
                        .NumTotalMercancias = TotMercancias

                        'Si es Transporte Internacional
                        If TransInternacionalBool Then
                            ' Entry takes precedence over exit when both are present, and neither
                            ' gives SIN_DEFINIR. The route is the entry route when that is
                            ' non-empty, otherwise the exit route.
                            .TransporteInternacional = TransInternacionalBool
                            .EntradaSalidaMercancia = If(EDICartaPorte.S_EntradaMerc = EDICartaPorteS_EntradaMerc.Entrada, eEntradaSalidaMercancia.ENTRADA, If(EDICartaPorte.S_SalidaMerc = EDICartaPorteS_SalidaMerc.Salida, eEntradaSalidaMercancia.SALIDA, eEntradaSalidaMercancia.SIN_DEFINIR))
                            .ViaEntradaSalida = If(Not String.IsNullOrEmpty(EDICartaPorte.S_ViaEntrada), EDICartaPorte.S_ViaEntrada, EDICartaPorte.S_ViaSalida)
                        End If
                    End With

                End If

                Dim CtoDetalleMerc As New List(Of CLS_CartaPorteMercancia_Info.CLS_CantidadTransporta_Info)
                Dim ColMercancia As New List(Of CLS_CartaPorteMercancia_Info)
                ' DetalleMercancia is declared outside the loop. Maritime items each get a new
                ' instance, while for other transport types every goods item references this one
                ' shared instance.
                Dim DetalleMercancia As New CLS_CartaPorteMercancia_Info.CLS_DetalleMercancia_Info
                Dim ColPedimentos As New List(Of CLS_CartaPortePedimento_Info.CLS_Pedimento_Info)
                For Each EDIMercancia As EDICartaPorteRutaMercancia In EDICartaPorte.Ruta.Mercancias
                    Dim PedimentoM As New CLS_CartaPortePedimento_Info.CLS_Pedimento_Info
                    Dim Mercancia As New CLS_CartaPorteMercancia_Info
                    If (ComplementoCartaPorte.TipoTransporte = eTipoTransporte.TRANSPORTE_MARITIMO) Then
                        DetalleMercancia = New CLS_CartaPorteMercancia_Info.CLS_DetalleMercancia_Info
                        With DetalleMercancia
                            .NumPiezas = EDIMercancia.S_NumPiezas
                            .PesoBruto = EDIMercancia.S_PesoBruto
                            .PesoNeto = EDIMercancia.S_PesoNeto
                            .PesoTara = EDIMercancia.S_PesoTara
                            .UnidadPeso = EDIMercancia.S_UnidadPeso
                        End With
                    End If

                    ' A goods item without MercanciaUbicacion makes the whole import return
                    ' Nothing, discarding everything mapped so far.
                    If EDIMercancia.MercanciaUbicacion Is Nothing Then Return Nothing
                    ' Customs documents are gathered from every SeriesLotes entry of every
                    ' location entry of this item.
                    For Each mercUbic As EDICartaPorteRutaMercanciaMercanciaUbicacion In EDIMercancia.MercanciaUbicacion
                        If mercUbic.SeriesLotes IsNot Nothing Then
                            For Each pedimento As EDICartaPorteRutaMercanciaMercanciaUbicacionSeriesLotes In mercUbic.SeriesLotes
                                PedimentoM = New CLS_CartaPortePedimento_Info.CLS_Pedimento_Info
                                With PedimentoM
                                    .Pedimento = pedimento.S_Pedimento
                                End With
                                ColPedimentos.Add(PedimentoM)
                            Next
                        End If
                    Next

                    Dim Register As Integer = 0
                    Dim cantidadRecoger As Integer = 0
                    If EDIMercancia.MercanciaUbicacion IsNot Nothing Then
                        Dim TotalAEntregar As Integer = 0
                        Dim TotalARecoger As Integer = 0
                        ' The origin is the first location entry with a positive pick-up quantity,
                        ' matched to its stop by Secuencia. Every delivery of this item records
                        ' that one origin.
                        Dim MercUbicOrigen As EDICartaPorteRutaMercanciaMercanciaUbicacion = Array.Find(EDIMercancia.MercanciaUbicacion, Function(x) x.CantidadARecoger > 0)
                        Dim UbiOrigen As EDICartaPorteRutaUbicacionParada = Array.Find(EDICartaPorte.Ruta.UbicacionParada, Function(x) x.Secuencia = MercUbicOrigen.Secuencia)
                        Dim UbiOrigenDestino As EDICartaPorteRutaUbicacionParada
                        For Each CantUbicTransp As EDICartaPorteRutaMercanciaMercanciaUbicacion In EDIMercancia.MercanciaUbicacion

                            TotalAEntregar += CantUbicTransp.CantiadAEntregar
                            TotalARecoger += CantUbicTransp.CantidadARecoger
                            ' Each delivery entry that is flagged and positive becomes a
                            ' CantidadTransporta. Its IDs are the stop IDs with the DE and OR
                            ' prefixes removed, which reverses the prefixes added on export.
                            If CantUbicTransp.CantiadAEntregarSpecified AndAlso CantUbicTransp.CantiadAEntregar > 0 Then
                                UbiOrigenDestino = Array.Find(EDICartaPorte.Ruta.UbicacionParada, Function(x) x.Secuencia = CantUbicTransp.Secuencia)
                                Dim cantiTransportada As New CLS_CartaPorteMercancia_Info.CLS_CantidadTransporta_Info
                                With cantiTransportada
                                    .CantidadTransporta = CantUbicTransp.CantiadAEntregar
                                    .CveTransporte = ""
                                    .IDDestino = UbiOrigenDestino.S_IDUbicacion.Replace("DE", "")
                                    .IDOrigen = UbiOrigen.S_IDUbicacion.Replace("OR", "")
                                End With
                                CtoDetalleMerc.Add(cantiTransportada)
                            End If
                        Next
                        ' Deliveries must add up to pick-ups. For example, a pick-up of 10 with
                        ' deliveries of 4 and 6 passes and sets Cantidad to 10, while deliveries
                        ' of 4 and 5 throw. Both totals are Integer, so each running sum is stored
                        ' as a whole number.
                        If TotalAEntregar <> TotalARecoger Then Throw New Exception("Total de mercancias es menor a la cantidad a entregar.")
                        Register = TotalARecoger
                    End If
                    With Mercancia
                        .BienesTransportados = EDIMercancia.S_BienesTransp
                        .Cantidad = Register
                        .CantidadesTransportadas = CtoDetalleMerc
                        .ClaveSTCC = EDIMercancia.S_ClaveSTCC
                        .Clave = EDIMercancia.CodigoEAN
                        .ClaveUnidad = EDIMercancia.S_ClaveUnidad
                        .MaterialPeligroso = EDIMercancia.S_MaterialPeligrosoSpecified
                        .CveMaterialPeligroso = EDIMercancia.S_CveMaterialPeligroso
                        .Descripcion = EDIMercancia.S_Descripcion
                        .DescripcionEmbalaje = EDIMercancia.S_DescripEmbalaje
                        .Embalaje = EDIMercancia.S_Embalaje
                        .FraccionArancelaria = EDIMercancia.S_FraccionArancelaria
                        .Moneda = EDIMercancia.S_Moneda.ToString()
                        .PesoEnKg = EDIMercancia.S_PesoEnKg
                        .Unidad = EDIMercancia.S_Unidad
                        .UUIDComercioExterior = EDIMercancia.S_UUIDComercioExt
                        .ValorMercancia = EDIMercancia.S_ValorMercancia
                        .DetalleMercancia = DetalleMercancia
                        .Pedimentos = ColPedimentos
                    End With
                    ' Fresh lists are created after each item, so every goods item keeps its own
                    ' quantity and customs lists.
                    CtoDetalleMerc = New List(Of CLS_CartaPorteMercancia_Info.CLS_CantidadTransporta_Info)
                    ColPedimentos = New List(Of CLS_CartaPortePedimento_Info.CLS_Pedimento_Info)

                    ColMercancia.Add(Mercancia)

                Next

                ComplementoCartaPorte.Mercancias = ColMercancia

            End If
            Dim ColUbicaciones As New List(Of CLS_CartaPorteUbicacion_Info)
            'Si hay ubicaciones
            If EDICartaPorte.Ruta.UbicacionParada IsNot Nothing Then
                Dim EDIUbicaciones As CLS_CartaPorteUbicacion_Info
                For Each EDIUbic As EDICartaPorteRutaUbicacionParada In EDICartaPorte.Ruta.UbicacionParada
                    EDIUbicaciones = New CLS_CartaPorteUbicacion_Info
                    ' The stop type follows the ID prefix: DE is tested first, then OR, and
                    ' anything else becomes INTERMEDIO.
                    Dim TipoUbicacion As eTipoUbicacion = If(EDIUbic.S_IDUbicacion.Contains("DE"), eTipoUbicacion.DESTINO, If(EDIUbic.S_IDUbicacion.Contains("OR"), eTipoUbicacion.ORIGEN, eTipoUbicacion.INTERMEDIO))
                    Dim Domicilio As EDICartaPorteCore.Domicilio = Nothing
                    If (EDIUbic.DatoContacto IsNot Nothing) Then Domicilio = EDIUbic.DatoContacto
                    ' The two-letter prefix is removed only when the whole ID is 8 characters
                    ' long. For example, "DE123456" gives "123456", while an ID of any other
                    ' length gives an empty string.
                    Dim IDUbicacion As String = If(Not String.IsNullOrEmpty(EDIUbic.S_IDUbicacion) And EDIUbic.S_IDUbicacion.Length = 8, EDIUbic.S_IDUbicacion.Remove(0, 2), "")
                    With EDIUbicaciones
                        .IDUbicacion = IDUbicacion
                        .DistanciaRecorrida = EDIUbic.KMDelTramo
                        ' The address is converted with IsEDI False into a CLS_Domicilio_Info,
                        ' which has no contact, e-mail or phone. The country enum is turned back
                        ' into its name.
                        .Domicilio = If(Domicilio IsNot Nothing, DatosDomicilio(Domicilio.Contacto, Domicilio.ECorreo, Domicilio.S_Calle,
                                                      Domicilio.S_CodigoPostal, Domicilio.S_Colonia, Domicilio.S_Estado,
                                                      Domicilio.S_Localidad, Domicilio.S_Municipio, Domicilio.S_NumeroExterior,
                                                      Domicilio.S_NumeroInterior, [Enum].GetName(GetType(Cat_Pais), EDIUbic.DatoContacto.S_Pais).ToString(), Domicilio.S_Referencia,
                                                      Domicilio.Telefono, False), Nothing)
                        ' The departure time is used unless it is Date.MinValue, in which case the
                        ' arrival time is used. This matches the export, which fills only one of
                        ' the two slots per stop type.
                        .FechaHora = If(EDIUbic.S_FechaHoraSalida.Equals(Date.MinValue), EDIUbic.S_FechaHoraLlegada, EDIUbic.S_FechaHoraSalida)
                        .Intermedio = False
                        ' An empty traffic value falls back to eNavegacionTrafico.Ninguno.
                        .NavegacionTrafico = If(Not String.IsNullOrEmpty(EDIUbic.S_NavegacionTrafico), EDIUbic.S_NavegacionTrafico, eNavegacionTrafico.Ninguno)
                        .Nombre = EDIUbic.S_NombreDestinatario
                        .NombreEstacion = EDIUbic.S_NombreEstacion
                        .NumEstacion = EDIUbic.S_NumEstacion
                        .RFC = EDIUbic.S_RFCDestinatario
                        .TipoEstacion = EDIUbic.S_TipoEstacion
                        .TipoUbicacion = TipoUbicacion
                        .Extranjero = False

                        ' Foreign status, tax registration and residence are set only when the RFC
                        ' equals the literal compared here. Residence additionally needs both a
                        ' registration number and a residence value; otherwise it stays Nothing.
                        If EDIUbic.S_RFCDestinatario.Equals("XEXX010101000") Then
                            .NumRegIdTrib = EDIUbic.S_NumRegIdTrib
                            .ResidenciaFiscal = If(String.IsNullOrWhiteSpace(EDIUbic.S_NumRegIdTrib) OrElse
                            String.IsNullOrWhiteSpace(EDIUbic.S_ResidenciaFiscal), Nothing,
                            [Enum].GetName(GetType(Cat_Pais), EDIUbic.S_ResidenciaFiscal))
                            .Extranjero = True
                        End If

                    End With

                    ColUbicaciones.Add(EDIUbicaciones)
                Next
                ComplementoCartaPorte.Ubicaciones = ColUbicaciones
            End If

            ' Figures and transport means are read from all Tramos. A Nothing Tramo array makes
            ' SetFigurasTransporteCCP return Nothing.
            ComplementoCartaPorte.FiguraTransporte = SetFigurasTransporteCCP(EDICartaPorte.Ruta.TramoUnidadVehiculo)
            ComplementoCartaPorte.Transporte = SetMediosTransporte(EDICartaPorte.Ruta.TramoUnidadVehiculo)

            Return ComplementoCartaPorte

        Catch ex As Exception
            Throw New Exception(String.Format("CreateCCPByEDIXMLFile: {0}", ex.Message), ex)
        End Try

    End Function

    Private Function SetDataEntityEDICartaPorte(FileName As String) As CLS_EDICartaPorte_Info
        Dim EDICPXML As New XmlDocument
        ' The argument is XML text, not a path: LoadXml parses it directly, and
        ' InsertCCartaPorteByEDI passes a document's InnerXml.
        EDICPXML.LoadXml(FileName)
        Return SetDataEntityEDICartaPorte(EDICPXML)
    End Function

    Private Function SetDataEntityEDICartaPorte(EDICPXML As XmlDocument) As CLS_EDICartaPorte_Info
        Dim EntityEDICartaPorte As New CLS_EDICartaPorte_Info
        Try
            ' The document is deserialized again to copy its header fields into the entity that is
            ' saved alongside the complement. A Nothing result makes the method return Nothing.
            Dim EDICartaPorte As EDICartaPorteCore.EDICartaPorte = EDICartaPorteCore.Funciones.FuncionesEDICP.Deserialize(EDICPXML)
            If Not EDICartaPorte Is Nothing Then
                Dim EDICP As String = EDICPXML.InnerXml
                With EntityEDICartaPorte
                    .Version = EDICartaPorte.Version
                    .IdentificadorUUID = EDICartaPorte.IdentificadorUUID
                    .S_DescripcionGuiaIdentificacion = EDICartaPorte.S_DescripGuiaIdentificacion
                    .S_PesoGuiaIdentificacion = EDICartaPorte.S_PesoGuiaIdentificacion
                    .Instruccion = EDICartaPorte.Instruccion
                    .S_RFCRemitente = EDICartaPorte.S_RFCRemitente
                    .RFCContratante = EDICartaPorte.RFCContratante
                    .RFCPagador = EDICartaPorte.RFCPagador
                    .IDRemitente = EDICartaPorte.IDRemitente
                    .IDContratante = EDICartaPorte.IDContratante
                    .IDPagador = EDICartaPorte.IDPagador
                    .SecuenciaEntradaOSalidaDelPais = EDICartaPorte.SecuenciaEntradaOSalidaDelPais
                    .S_NombreRemitente = EDICartaPorte.S_NombreRemitente
                    .S_NumRegIdTrib = EDICartaPorte.S_NumRegIdTrib
                    ' Residence and destination country are parsed into Cat_Pais when present,
                    ' otherwise they become an empty string. Origin country and the entry and exit
                    ' values are copied without that step.
                    .S_ResidenciaFiscal = If(Not String.IsNullOrEmpty(EDICartaPorte.S_ResidenciaFiscal), [Enum].Parse(GetType(Cat_Pais), EDICartaPorte.S_ResidenciaFiscal), "")
                    ' Same international rule as the import: only an explicit No yields False.
                    .S_TranspInternacional = If(Not String.IsNullOrEmpty(EDICartaPorte.S_TranspInternac) AndAlso EDICartaPorte.S_TranspInternac = EDICartaPorteS_TranspInternac.No, False, True)
                    .S_EntradaMercancia = EDICartaPorte.S_EntradaMerc
                    .S_SalidaMercancia = EDICartaPorte.S_SalidaMerc
                    .S_ViaEntrada = EDICartaPorte.S_ViaEntrada
                    .S_ViaSalida = EDICartaPorte.S_ViaSalida
                    .S_PaisOrigen = EDICartaPorte.S_PaisOrigen
                    .S_PaisDestino = If(Not String.IsNullOrEmpty(EDICartaPorte.S_PaisDestino), [Enum].Parse(GetType(Cat_Pais), EDICartaPorte.S_PaisDestino), "")
                    ' The full XML text of the cleaned document is stored on the entity and
                    ' matches the EDICPXML template field.
                    .EDICPXML = EDICP
                End With
            Else
                EntityEDICartaPorte = Nothing
            End If

            Return EntityEDICartaPorte
        Catch ex As Exception
            Throw New Exception(String.Format("SetDataEntityEDICartaPorte: {0}", ex.Message), ex)
        End Try
    End Function
    Private Function SetFigurasTransporteCCP(EDICPTramoUnidadVehic As EDICartaPorteCore.EDICartaPorteRutaTramoUnidadVehiculo()) As CLS_ComplementoCartaPorte_Info.CLS_FiguraTransporte_Info
        Try
            ' The four lists are created up front, so callers get empty lists rather than Nothing.
            ' The exception is a Nothing Tramo array, for which the method returns Nothing.
            Dim FigurasCCP As New CLS_ComplementoCartaPorte_Info.CLS_FiguraTransporte_Info
            With FigurasCCP
                .Operadores = New List(Of CLS_CartaPorteOperador_Info)
                .Propietarios = New List(Of CLS_CartaPortePropietario_Info)
                .Arrendatarios = New List(Of CLS_CartaPorteArrendatario_Info)
                .Notificados = New List(Of CLS_CartaPorteNotificado_Info)
            End With
            If EDICPTramoUnidadVehic Is Nothing Then Return Nothing
            Dim partesTransportequeUsan As New List(Of CLS_TipoFigura_Info.CLS_ParteTransporte_Info)

            ' A single ParteTransporte with Id 1 is taken from the first unit's autotransport
            ' data, or else from its maritime data. This one list instance is shared by every
            ' Propietario and Arrendatario below, so a change through one of them is seen by all
            ' of them.
            Dim partesTransporte As New CLS_TipoFigura_Info.CLS_ParteTransporte_Info
            If EDICPTramoUnidadVehic(0)?.UnidadesVehiculos(0)?.AutotransporteFederal IsNot Nothing AndAlso EDICPTramoUnidadVehic(0)?.UnidadesVehiculos(0)?.AutotransporteFederal?.S_ParteTransporte IsNot Nothing Then
                partesTransporte.Id = 1
                partesTransporte.ParteTransporte = EDICPTramoUnidadVehic(0)?.UnidadesVehiculos(0)?.AutotransporteFederal?.S_ParteTransporte
                partesTransportequeUsan.Add(partesTransporte)
            ElseIf EDICPTramoUnidadVehic(0)?.UnidadesVehiculos(0)?.TransporteMaritimo IsNot Nothing AndAlso EDICPTramoUnidadVehic(0)?.UnidadesVehiculos(0)?.TransporteMaritimo?.S_ParteTransporte IsNot Nothing Then
                partesTransporte.Id = 1
                partesTransporte.ParteTransporte = EDICPTramoUnidadVehic(0)?.UnidadesVehiculos(0)?.TransporteMaritimo?.S_ParteTransporte
                partesTransportequeUsan.Add(partesTransporte)
            End If

            ' Figures are collected from every unit of every Tramo, not only from the first unit.
            For Each x In EDICPTramoUnidadVehic
                For Each y In x.UnidadesVehiculos
                    For Each z As EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoTipoFigura In y.TipoFigura
                        Dim pais As String
                        ' The residence is turned into its Cat_Pais name when present, otherwise
                        ' it is an empty string.
                        Dim residenciaFiscal = If(Not String.IsNullOrEmpty(z.S_ResidenciaFiscalFigura), [Enum].GetName(GetType(Cat_Pais), z.S_ResidenciaFiscalFigura), "")
                        If z.S_TipoFigura = 1 Then

                            Dim operador As New CLS_CartaPorteOperador_Info
                            With operador
                                ' The address is copied only when DomicilioEspecificado is True on
                                ' the freshly created entity. Whether addresses are imported
                                ' therefore depends on that property's value right after
                                ' construction.
                                If .DomicilioEspecificado AndAlso z.DatoContacto IsNot Nothing Then
                                    pais = [Enum].GetName(GetType(Cat_Pais), z.DatoContacto.S_Pais)
                                    .Domicilio = If(z.DatoContacto IsNot Nothing, DatosDomicilio(z.DatoContacto.Contacto, z.DatoContacto.ECorreo, z.DatoContacto.S_Calle,
                                                  z.DatoContacto.S_CodigoPostal, z.DatoContacto.S_Colonia, z.DatoContacto.S_Estado,
                                                  z.DatoContacto.S_Localidad, z.DatoContacto.S_Municipio, z.DatoContacto.S_NumeroExterior,
                                                  z.DatoContacto.S_NumeroInterior, pais, z.DatoContacto.S_Referencia,
                                                  z.DatoContacto.Telefono, False), Nothing)
                                End If
                                ' Extranjero is taken from the residence Specified flag, reversing
                                ' how SetFigurasTransporteEDI sets that flag.
                                .Extranjero = z.S_ResidenciaFiscalFiguraSpecified
                                .Nombre = z.S_NombreFigura
                                .NumLicencia = z.S_NumLicencia
                                .NumRegIdTrib = z.S_NumRegIdTribFigura
                                .ResidenciaFiscal = residenciaFiscal
                                .RFC = z.S_RFCFigura
                            End With
                            FigurasCCP.Operadores.Add(operador)
                        ElseIf Not (z.S_TipoFigura = 1) Then
                            ' Codes 2, 3 and 4 fill Propietarios, Arrendatarios and Notificados,
                            ' and any other code is ignored. Notificados receive no
                            ' PartesTransporte.
                            Select Case z.S_TipoFigura
                                Case 2
                                    Dim propietario As New CLS_CartaPortePropietario_Info
                                    With propietario
                                        If .DomicilioEspecificado AndAlso z.DatoContacto IsNot Nothing Then
                                            pais = [Enum].GetName(GetType(Cat_Pais), z.DatoContacto.S_Pais)
                                            .Domicilio = If(z.DatoContacto IsNot Nothing, DatosDomicilio(z.DatoContacto.Contacto, z.DatoContacto.ECorreo, z.DatoContacto.S_Calle,
                                                          z.DatoContacto.S_CodigoPostal, z.DatoContacto.S_Colonia, z.DatoContacto.S_Estado,
                                                          z.DatoContacto.S_Localidad, z.DatoContacto.S_Municipio, z.DatoContacto.S_NumeroExterior,
                                                          z.DatoContacto.S_NumeroInterior,
                                                          pais, z.DatoContacto.S_Referencia,
                                                          z.DatoContacto.Telefono, False), Nothing)
                                        End If
                                        .Extranjero = z.S_ResidenciaFiscalFiguraSpecified
                                        .Nombre = z.S_NombreFigura
                                        .NumRegIdTrib = z.S_NumRegIdTribFigura
                                        .ResidenciaFiscal = residenciaFiscal
                                        .RFC = z.S_RFCFigura
                                        .PartesTransporte = partesTransportequeUsan
                                    End With
                                    FigurasCCP.Propietarios.Add(propietario)
                                Case 3
                                    Dim arrendatario As New CLS_CartaPorteArrendatario_Info
                                    With arrendatario
                                        If .DomicilioEspecificado AndAlso z.DatoContacto IsNot Nothing Then
                                            pais = [Enum].GetName(GetType(Cat_Pais), z.DatoContacto.S_Pais)
                                            .Domicilio = If(z.DatoContacto IsNot Nothing, DatosDomicilio(z.DatoContacto.Contacto, z.DatoContacto.ECorreo, z.DatoContacto.S_Calle,
                                                          z.DatoContacto.S_CodigoPostal, z.DatoContacto.S_Colonia, z.DatoContacto.S_Estado,
                                                          z.DatoContacto.S_Localidad, z.DatoContacto.S_Municipio, z.DatoContacto.S_NumeroExterior,
                                                          z.DatoContacto.S_NumeroInterior,
                                                          pais, z.DatoContacto.S_Referencia,
                                                          z.DatoContacto.Telefono, False), Nothing)
                                        End If
                                        .Extranjero = z.S_ResidenciaFiscalFiguraSpecified
                                        .Nombre = z.S_NombreFigura
                                        .NumRegIdTrib = z.S_NumRegIdTribFigura
                                        .ResidenciaFiscal = residenciaFiscal
                                        .RFC = z.S_RFCFigura
                                        .PartesTransporte = partesTransportequeUsan
                                    End With

                                    FigurasCCP.Arrendatarios.Add(arrendatario)
                                Case 4
                                    Dim notificado As New CLS_CartaPorteNotificado_Info
                                    With notificado
                                        If .DomicilioEspecificado AndAlso z.DatoContacto IsNot Nothing Then
                                            pais = [Enum].GetName(GetType(Cat_Pais), z.DatoContacto.S_Pais)
                                            .Domicilio = If(z.DatoContacto IsNot Nothing, DatosDomicilio(z.DatoContacto.Contacto, z.DatoContacto.ECorreo, z.DatoContacto.S_Calle,
                                                          z.DatoContacto.S_CodigoPostal, z.DatoContacto.S_Colonia, z.DatoContacto.S_Estado,
                                                          z.DatoContacto.S_Localidad, z.DatoContacto.S_Municipio, z.DatoContacto.S_NumeroExterior,
                                                          z.DatoContacto.S_NumeroInterior,
                                                          pais, z.DatoContacto.S_Referencia,
                                                          z.DatoContacto.Telefono, False), Nothing)
                                        End If
                                        .Extranjero = z.S_ResidenciaFiscalFiguraSpecified
                                        .Nombre = z.S_NombreFigura
                                        .NumRegIdTrib = z.S_NumRegIdTribFigura
                                        .ResidenciaFiscal = residenciaFiscal
                                        .RFC = z.S_RFCFigura
                                    End With
                                    FigurasCCP.Notificados.Add(notificado)
                            End Select
                        End If
                    Next
                Next
            Next

            Return FigurasCCP
        Catch ex As Exception
            Throw New Exception(String.Format("SetFigurasTransporte: {0}", ex.Message), ex)
        End Try
    End Function

    Private Function SetMediosTransporte(EDIMediosTransporte As EDICartaPorteCore.EDICartaPorteRutaTramoUnidadVehiculo()) As CLS_ComplementoCartaPorte_Info.CLS_TipoTransporte_Info
        Try
            ' Trailers and containers are collected into lists that span all Tramos, and the units
            ' below are given these same list instances. A unit therefore sees every trailer or
            ' container gathered up to and including its own Tramo.
            Dim Remolques As New List(Of CLS_CartaPorteAutoTransporteFederal_Info.CLS_Remolque_Info)
            Dim Contenedores As New List(Of CLS_CartaPorteTransporteMaritimo_Info.CLS_Contenedor_Info)

            Dim MediosTransporte As New CLS_ComplementoCartaPorte_Info.CLS_TipoTransporte_Info
            For Each EDIMediosTra In EDIMediosTransporte
                If (EDIMediosTra.RemolquesContenedores IsNot Nothing) Then
                    For Each RemoquesCont In EDIMediosTra.RemolquesContenedores
                        If (RemoquesCont.RemolqueAutoTransporteFederal IsNot Nothing) Then
                            Dim Remolque As New CLS_CartaPorteAutoTransporteFederal_Info.CLS_Remolque_Info
                            With Remolque
                                .Placa = RemoquesCont.RemolqueAutoTransporteFederal.S_Placa
                                .SubTipoRemolque = RemoquesCont.RemolqueAutoTransporteFederal.S_SubTipoRem
                            End With
                            Remolques.Add(Remolque)
                        End If
                    Next
                    ' Containers are read only from entries where both BarcazaMaritimo and
                    ' ContenedorMaritimo are present.
                    For Each RemoquesCont In EDIMediosTra.RemolquesContenedores
                        If (RemoquesCont.BarcazaMaritimo IsNot Nothing AndAlso RemoquesCont.BarcazaMaritimo.ContenedorMaritimo IsNot Nothing) Then
                            Dim EDIContenedor As New CLS_CartaPorteTransporteMaritimo_Info.CLS_Contenedor_Info
                            With EDIContenedor
                                .MatriculaContenedor = RemoquesCont.BarcazaMaritimo.ContenedorMaritimo.S_MatriculaContenedor
                                .TipoContenedor = RemoquesCont.BarcazaMaritimo.ContenedorMaritimo.S_TipoContenedor
                                .NumPrecinto = RemoquesCont.BarcazaMaritimo.ContenedorMaritimo.S_NumPrecinto
                            End With
                            Contenedores.Add(EDIContenedor)
                        End If
                    Next
                End If

                If (EDIMediosTra.UnidadesVehiculos IsNot Nothing) Then
                    For Each UnidadVehic In EDIMediosTra.UnidadesVehiculos
                        ' Each unit with autotransport data replaces
                        ' MediosTransporte.AutotransporteFederal, so when there are several such
                        ' units the last one wins. The maritime block follows the same rule.
                        If (UnidadVehic.AutotransporteFederal IsNot Nothing) Then
                            MediosTransporte.AutotransporteFederal = New CLS_CartaPorteAutoTransporteFederal_Info
                            With MediosTransporte.AutotransporteFederal
                                .AnioModeloVM = UnidadVehic.AutotransporteFederal.S_AnioModeloVM
                                .CartaPorteId = 0
                                .ConfigVehicular = UnidadVehic.AutotransporteFederal.S_ConfigVehicular
                                ' NombreAseguradora and NumPolizaSeguro repeat the cargo insurer
                                ' and cargo policy. Seguros is read without ?. here, unlike in the
                                ' maritime block.
                                .NombreAseguradora = UnidadVehic.Seguros.S_AseguraCarga
                                .NumPolizaSeguro = UnidadVehic.Seguros.S_PolizaCarga
                                .AseguraMedAmbiente = UnidadVehic.Seguros.S_AseguraMedAmbiente
                                .PolizaMedAmbiente = UnidadVehic.Seguros.S_PolizaMedAmbiente
                                .AseguraCarga = UnidadVehic.Seguros.S_AseguraCarga
                                .PolizaCarga = UnidadVehic.Seguros.S_PolizaCarga
                                .AseguraRespCivil = UnidadVehic.Seguros.S_AseguraRespCivil
                                .PolizaRespCivil = UnidadVehic.Seguros.S_PolizaRespCivil
                                .PrimaSeguro = UnidadVehic.Seguros.S_PrimaSeguro
                                .PermisoSCT = UnidadVehic.AutotransporteFederal.S_PermSCT
                                .PlacaVM = UnidadVehic.AutotransporteFederal.S_PlacaVM
                                .Remolques = Remolques
                                ' Same permit-text rule as in the export.
                                If (UnidadVehic.AutotransporteFederal.S_PermSCT.Trim.Equals("TPXX00", StringComparison.OrdinalIgnoreCase) AndAlso
                                    String.IsNullOrWhiteSpace(UnidadVehic.AutotransporteFederal.S_NumPermisoSCT)) Then
                                    .NumPermisoSCT = "Permiso no contemplado en el catálogo"
                                Else
                                    .NumPermisoSCT = UnidadVehic.AutotransporteFederal.S_NumPermisoSCT
                                End If
                            End With
                        End If
                        If (UnidadVehic.TransporteMaritimo IsNot Nothing) Then
                            MediosTransporte.TransporteMaritimo = New CLS_CartaPorteTransporteMaritimo_Info
                            With MediosTransporte.TransporteMaritimo
                                .AnioEmbarcacion = UnidadVehic.TransporteMaritimo.S_AnioEmbarcacion
                                .Calado = UnidadVehic.TransporteMaritimo.S_Calado
                                .Eslora = UnidadVehic.TransporteMaritimo.S_Eslora
                                .LineaNaviera = UnidadVehic.TransporteMaritimo.S_LineaNaviera
                                .Manga = UnidadVehic.TransporteMaritimo.S_Manga
                                .Matricula = UnidadVehic.TransporteMaritimo.S_Matricula
                                .NacionalidadEmbarcacion = CStr(UnidadVehic.TransporteMaritimo.S_NacionalidadEmbarc)
                                .NombreAgenteNaviero = UnidadVehic.TransporteMaritimo.S_NombreAgenteNaviero
                                ' Seguros is read with ?. here, so a maritime unit without
                                ' insurance gets Nothing for both insurer and policy.
                                .NombreAseguradora = UnidadVehic.Seguros?.S_AseguraCarga
                                .NombreEmbarcacion = UnidadVehic.TransporteMaritimo.S_NombreEmbarc
                                .NumAutorizacionNaviero = UnidadVehic.TransporteMaritimo.S_NumAutorizacionNaviero
                                .NumConocimientoEmbarque = UnidadVehic.TransporteMaritimo.S_NumConocEmbarc
                                .NumeroCertificadoITC = UnidadVehic.TransporteMaritimo.S_NumCertITC
                                .NumeroOMI = UnidadVehic.TransporteMaritimo.S_NumeroOMI
                                .NumPermisoSCT = UnidadVehic.TransporteMaritimo.S_NumPermisoSCT
                                .NumPolizaSeguro = UnidadVehic.Seguros?.S_PolizaCarga
                                .NumViaje = UnidadVehic.TransporteMaritimo.S_NumViaje
                                .PermisoSCT = UnidadVehic.TransporteMaritimo.S_PermSCT
                                .TipoCarga = CStr(UnidadVehic.TransporteMaritimo.S_TipoCarga)
                                .TipoEmbarcacion = UnidadVehic.TransporteMaritimo.S_TipoEmbarcacion
                                .UnidadesArqueoBruto = UnidadVehic.TransporteMaritimo.S_UnidadesDeArqBruto
                                .Contenedores = Contenedores
                            End With
                        End If
                    Next
                End If
            Next
            Return MediosTransporte
        Catch ex As Exception
            Throw New Exception(String.Format("SetMediosTransporte: {0}", ex.Message), ex)
        End Try
    End Function

    Private Function DatosDomicilio(contacto As String, correo As String, calle As String, CP As String, colonia As String,
                                    estado As String, localidad As String, municipio As String,
                                    numExt As String, numInt As String, pais As String,
                                    referencia As String, telefono As String,
                                    IsEDI As Boolean) As Object
        Dim Domicilio As Object
        ' Returns an Object and fills it through late binding, because the two target types use
        ' different property names. IsEDI True builds an EDICartaPorteCore.Domicilio with
        ' S_-prefixed names plus contact, e-mail and phone; IsEDI False builds a
        ' CLS_Domicilio_Info without those three. Every blank or whitespace-only argument becomes
        ' Nothing.
        If IsEDI Then
            Domicilio = New EDICartaPorteCore.Domicilio
        Else
            Domicilio = New CLS_Domicilio_Info
        End If
        With Domicilio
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
                ' The EDI country is parsed into Cat_Pais. A blank country passes Nothing to
                ' CType, which gives the enum's zero value rather than Nothing.
                .S_Pais = CType(If(String.IsNullOrWhiteSpace(pais), Nothing, [Enum].Parse(GetType(Cat_Pais), pais)), Cat_Pais)
                .S_Referencia = If(String.IsNullOrWhiteSpace(referencia), Nothing, referencia)
                .Telefono = If(String.IsNullOrWhiteSpace(telefono), Nothing, telefono)
            Else
                ' The entity keeps the country as its name string, and contacto, correo and
                ' telefono are not used in this branch.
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
        Return Domicilio
    End Function

#End Region


    Public Sub SetCartaPorteOperacionId(OperacionBookId As Integer, OperacionId As Integer, CartaPorteId As Integer)
        Try
            ' Delegates to the data layer and wraps any failure with the method name.
            EDICartaPorteDAL.SetCartaPorteOperacionId(OperacionBookId, OperacionId, CartaPorteId)
        Catch ex As Exception
            Throw New Exception(String.Format("SetCartaPorteOperacionId: {0}", ex.Message), ex)
        End Try

    End Sub

    Public Sub CreateProcedure_SetCartaPorteOperacionId()
        Try
            Dim SqlText As String = ""

            ' Installs or refreshes the stored procedure from the embedded resource script. When
            ' the procedure does not exist, the script runs unchanged; otherwise every "CREATE" in
            ' the script text is replaced with "ALTER" (case-sensitive) before it runs against
            ' ConnectionString.
            If Not LORVAVEX.EVRERA.DataAccess.SqlHelper.StoreProcedureExists("usp_SetCartaPorteOperacionId") Then
                SqlText = My.Resources.usp_SetCartaPorteOperacionId
                LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(SqlText, ConnectionString)
            ElseIf LORVAVEX.EVRERA.DataAccess.SqlHelper.StoreProcedureExists("usp_SetCartaPorteOperacionId") Then
                'alter
                SqlText = My.Resources.usp_SetCartaPorteOperacionId.Replace("CREATE", "ALTER")
                LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(SqlText, ConnectionString)
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("CreateProcedure_SetCartaPorteOperacionId: {0}", ex.Message))
        End Try
    End Sub

    Public Sub CreateProcedure_GetCartaPorteById()
        Try
            Dim SqlText As String
            ' Same create-or-alter pattern as above, applied to usp_GetCartaPorte and its resource
            ' script.
            If Not LORVAVEX.EVRERA.DataAccess.SqlHelper.StoreProcedureExists("usp_GetCartaPorte") Then
                SqlText = My.Resources.usp_GetCartaPorte
                LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(SqlText, ConnectionString)
            ElseIf LORVAVEX.EVRERA.DataAccess.SqlHelper.StoreProcedureExists("usp_GetCartaPorte") Then
                'alter
                SqlText = My.Resources.usp_GetCartaPorte.Replace("CREATE", "ALTER")
                LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(SqlText, ConnectionString)
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("CreateProcedure_GetCartaPorteById: {0}", ex.Message))
        End Try

    End Sub

    Public Function CreateDataSetCartaPorte(CartaPorteId As Integer) As CLS_ComplementoCartaPorte_Info
        Try
            ' Thin wrapper over GetCartaPorteById that adds the method name to errors.
            ' CreateEDICCPByCCartaPorte treats a Nothing result as a missing id.
            Dim CartaPorte As CLS_ComplementoCartaPorte_Info = GetCartaPorteById(CartaPorteId)

            Return CartaPorte

        Catch ex As Exception
            Throw New Exception(String.Format("CreateDataSetCartaPorte: {0}", ex.Message), ex)
        End Try
    End Function

    Public Function GetCartaPorteById(cartaPorteId As Integer) _
                                                    As EntityObjects.CLS_ComplementoCartaPorte_Info
        ' The raw DataSet comes from the data layer, and the operation helper builds the entity
        ' from it. The late-bound result is then cast to CLS_ComplementoCartaPorte_Info, which
        ' throws InvalidCastException for any other type.
        Dim ds As DataSet = Me.GetOperacionCartaPorteDataSet(cartaPorteId)
        Return CType(OperacionBAL.GetOperacionCartaPorte(ds), CLS_ComplementoCartaPorte_Info)
    End Function

    Public Function GetOperacionCartaPorteDataSet(CartaPorteId As Integer) As DataSet
        Return EDICartaPorteDAL.GetComplementoCartaPorteDataSet(CartaPorteId)
    End Function

    Public Function SaveComplementoCartaPorte(CCartaPorte As CLS_ComplementoCartaPorte_Info, EDICP As CLS_EDICartaPorte_Info) As Integer

        Try
            ' When CCartaPorte is Nothing, no Return is reached and the Integer function returns
            ' 0.
            If CCartaPorte IsNot Nothing Then
                Return EDICartaPorteDAL.SaveComplementoCartaPorte(CCartaPorte, EDICP)
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("SaveComplementoCartaPorte: {0}", ex.Message), ex)
        End Try

    End Function

    Public Function Save(ByVal EntityObject As CLS_EDICartaPorte_Info) As Integer

        Try
            If Not EntityObject Is Nothing Then
                With EntityObject
                    ' An Id of 0 means a new record, and the DAL's Insert result is returned.
                    ' Otherwise Update runs, and the existing Id is returned when at least one row
                    ' changed; if no row changed, 0 is returned.
                    If .Id = 0 Then
                        Return EDICartaPorteDAL.Insert(EntityObject)
                    Else
                        'Si no hubo ningún registro actualizado, DEVERIA ser un error
                        'Ya que la operación ya debio existir
                        'porque es PrimaryKey
                        Dim rowsAffected As Integer = EDICartaPorteDAL.Update(EntityObject)
                        Return If(rowsAffected > 0, .Id, 0)
                    End If
                End With
            Else
                ' A Nothing entity raises this message, which the catch below then prefixes with
                ' "Save:".
                Throw New Exception("No recibí el parámetro correcto para guardar los datos.")
            End If

        Catch ex As Exception
            Throw New Exception(String.Format("Save: {0}", ex.Message), ex)
        End Try

    End Function

#Region "ManejoDeArchivosEDICP"
    Public Function ImportDocumentGrid(FilePath As String, dt As DataTable)
        ' Builds a row of dt holding the file name and full path but does not add it to the table.
        ' The function has no declared type, so it returns Object. For "dir\sub\a.xml", FileName
        ' is "a.xml".
        Dim EDICPRow = dt.NewRow()
        With EDICPRow
            EDICPRow("FileName") = FilePath.Split("\"c).Last()
            EDICPRow("FilePath") = FilePath
        End With
        Return EDICPRow
    End Function

    Public Function ImportDocument(FilePath As String, EntityEDICP As EntityObjects.CLS_EDICartaPorte_Info, dt As DataTable) As DataTable
        ' Builds a one-row result table with dt's schema (Clone copies the columns, not the rows)
        ' and moves the source file into Errores or Procesados under EDICartaPorteXML in the
        ' current directory. MoveXML does not create those folders, and a failed move is caught
        ' below and reported in the row.
        Dim EDICPColum As DataTable = dt.Clone
        Dim EDICPRow As DataRow = EDICPColum.NewRow
        Dim DirFilePathError = System.Environment.CurrentDirectory & "\EDICartaPorteXML\Errores"
        Dim DirFilePathImport = System.Environment.CurrentDirectory & "\EDICartaPorteXML\Procesados"
        Dim FileName = FilePath.Split("\"c).Last
        ' FilePathNew is the folder part of the path, obtained by removing "\" plus the file name.
        ' For example, "dir\sub\a.xml" gives "dir\sub".
        Dim FilePathNew As String = FilePath.Replace("\" & FileName, "")
        Try
            ' A Nothing entity means the import failed. The row is flagged with IsImport "0" and a
            ' fixed message, and the file goes to the error folder.
            If EntityEDICP Is Nothing Then
                EDICPRow("FileName") = FilePath.Split("\"c).Last()
                EDICPRow("FilePath") = FilePathNew
                EDICPRow("IsImport") = "0"
                EDICPRow("ResultMessage") = "No se pudo importar correctamente. Favor de verificarel el xml."
                MoveXML(FilePath, DirFilePathError)
                EDICPColum.Rows.Add(EDICPRow)
                Return EDICPColum
            End If

            With EDICPRow
                .Item("FileName") = FilePath.Split("\"c).Last()
                .Item("Version") = EntityEDICP.Version
                .Item("IdentificadorUUID") = EntityEDICP.IdentificadorUUID
                .Item("S_NumeroGuiaIdentificacion") = EntityEDICP.S_NumeroGuiaIdentificacion
                .Item("S_DescripcionGuiaIdentificacion") = EntityEDICP.S_DescripcionGuiaIdentificacion
                .Item("S_PesoGuiaIdentificacion") = EntityEDICP.S_PesoGuiaIdentificacion
                .Item("Instruccion") = EntityEDICP.Instruccion
                .Item("S_RFCRemitente") = EntityEDICP.S_RFCRemitente
                .Item("RFCContratante") = EntityEDICP.RFCContratante
                .Item("RFCPagador") = EntityEDICP.RFCPagador
                .Item("IDRemitente") = EntityEDICP.IDRemitente
                .Item("IDContratante") = EntityEDICP.IDContratante
                .Item("IDPagador") = EntityEDICP.IDPagador
                .Item("SecuenciaEntradaOSalidaDelPais") = EntityEDICP.SecuenciaEntradaOSalidaDelPais
                .Item("S_NombreRemitente") = EntityEDICP.S_NombreRemitente
                .Item("S_NumRegIdTrib") = EntityEDICP.S_NumRegIdTrib
                .Item("S_ResidenciaFiscal") = EntityEDICP.S_ResidenciaFiscal
                .Item("S_TranspInternacional") = EntityEDICP.S_TranspInternacional
                .Item("S_EntradaMercancia") = EntityEDICP.S_EntradaMercancia
                .Item("S_SalidaMercancia") = EntityEDICP.S_SalidaMercancia
                .Item("S_ViaEntrada") = EntityEDICP.S_ViaEntrada
                .Item("S_ViaSalida") = EntityEDICP.S_ViaSalida
                .Item("S_PaisOrigen") = EntityEDICP.S_PaisOrigen
                .Item("S_PaisDestino") = EntityEDICP.S_PaisDestino
                .Item("FilePath") = FilePathNew
                .Item("ResultMessage") = "Importado Correctamente"
                .Item("IsImport") = "1"
            End With

            ' The file is moved only after every column has been filled, so a failure while
            ' filling leaves the file where it was.
            MoveXML(FilePath, DirFilePathImport)
            EDICPColum.Rows.Add(EDICPRow)
            Return EDICPColum

        Catch ex As Exception
            ' Errors become the row's message with IsImport "0". Columns filled before the failure
            ' keep their values, and nothing is rethrown to the caller.
            EDICPRow.Item("ResultMessage") = ex.Message
            EDICPRow.Item("IsImport") = "0"
            EDICPColum.Rows.Add(EDICPRow)
            Return EDICPColum
        End Try
    End Function

    Public Sub MoveXML(FilePath As String, NewFilePath As String)
        ' The destination is the target folder followed by the source file name, taken as the text
        ' after the last backslash.
        Dim NewFilePathImport = NewFilePath & "\" & FilePath.Split("\"c).Last
        Try
            ' A missing source file does nothing. An existing destination is deleted first because
            ' File.Move does not overwrite.
            If IO.File.Exists(FilePath) Then
                If IO.File.Exists(NewFilePathImport) Then IO.File.Delete(NewFilePathImport)
                IO.File.Move(FilePath, NewFilePathImport)
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("MoveXML: {0}", ex.Message), ex)
        End Try

    End Sub

#End Region

#End Region
End Class
