' Converts a stored carta porte complement (CLS_ComplementoCartaPorte_Info) into an EDICartaPorte
' XML object and back, and describes the book and template used to store EDI header rows. Export
' runs CreateEDIXMLFile, then CreateEDICCPByCCartaPorte, which loads the complement through
' GetCartaPorteById (a DAL DataSet turned into an entity by OperacionBAL). It then fills the EDI
' tree section by section, serializes it and strips stop attributes with DeleteXmlAttributes.
' Import runs the other way: applyXMLFormat cleans attribute values, CreateCCPByEDIXMLFile and its
' Set… helpers rebuild the entity, SetDataEntityEDICartaPorte captures header fields plus the XML
' text, and SaveComplementoCartaPorte stores both through the shared EDICartaPorteDAL. Both
' directions link stops by Secuencia numbers and by "OR"/"DE" prefixes on S_IDUbicacion.
' ImportDocument and MoveXML record each file's outcome in a summary row and move the file into a
' processed or error folder.
Imports CartaPorteCore.DataLayer
Imports CartaPorteCore.EntityObjects
Imports CartaPorteCore.General.CLS_Enumeradores
Imports EDICartaPorteCore
Imports EDICartaPorteCore.Funciones
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml
Namespace BusinessLayer
''' <summary>
''' Business layer for the EDICartaPorte book. All database work goes through EDICartaPorteDAL and
''' complement loading through OperacionBAL, both created in the constructor, so an instance is
''' ready to use as soon as New returns.
''' </summary>
Public Class CLS_EDICartaPorte_BAL
    ''' <summary>
    ''' Copied into the CLS_Template built by GetBookStructure, so changing it changes the version
    ''' stored with the template.
    ''' </summary>
    Public Const TemplateVersion = "1.0.0.0"
    ''' <summary>
    ''' Used as the book name, the header table name and the template description. CreateEDIXMLFile
    ''' also uses it as the name of the export folder under the current directory.
    ''' </summary>
    Public Const BookName = "EDICartaPorte"
    ''' <summary>
    ''' Protected, so derived classes reach this same DAL instance and the connection string set
    ''' through ConnectionString.
    ''' </summary>
    Protected EDICartaPorteDAL As CLS_EDICartaPorte_DAL
    ''' <summary>
    ''' Reads and writes the connection string directly on the DAL with no local copy. Setting it
    ''' affects every later DAL call made by this instance.
    ''' </summary>
    Public Property ConnectionString() As String
        Get
            Return EDICartaPorteDAL.ConnectionString
        End Get
        Set(value As String)
            EDICartaPorteDAL.ConnectionString = value
        End Set
    End Property

#Region "Constructores"
    ''' <summary>
    ''' Declared without a type, so it is Object and calls on it, such as GetOperacionCartaPorte in
    ''' GetCartaPorteById, are resolved late at run time.
    ''' </summary>
    Private OperacionBAL
    ''' <summary>
    ''' Both collaborators are created eagerly; ConnectionString and every data method dereference
    ''' EDICartaPorteDAL without checking it for Nothing.
    ''' </summary>
    Public Sub New()
        OperacionBAL = New CLS_OperacionCartaPorte_BAL()
        EDICartaPorteDAL = New CLS_EDICartaPorte_DAL()
    End Sub

#End Region

#Region "Estructura"

    ''' <summary>
    ''' Crear la estructura del libro, incluyendo el template.
    ''' </summary>
    ''' <param name="AssemblyName">El nombre del ensamblado (DLL) que contiene al libro</param>
    ''' <returns>La estructura del libro almacenada en el proyecto.</returns>
    Public Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
        ' Builds the book description and the template and wraps them, together with the caller's
        ' assembly name, in a CLS_BookStructure. The header table takes BookName, the detail table
        ' is EDICartaPorteDET and Status starts at 0.
        Try
            ' The title is "Book " followed by BookName, giving "Book EDICartaPorte".
            Dim BookTitle As String = String.Format("Book {0}", BookName)
            Dim BookData As New CLS_BookInfo()
            With BookData
                .Name = BookName
                .Description = "Datos generales del EDI Carta Porte."
                .HeaderTableName = BookName
                .DetailTableName = "EDICartaPorteDET"
                .Status = 0
            End With
            ' The template's field list comes from GetTemplateFields, which is Overridable, so a
            ' derived class's override decides the layout stored here.
            Dim Template As New CLS_Template() With {
                             .Version = TemplateVersion,
                             .Description = BookName,
                             .Fields = GetTemplateFields()
            }
            Return New CLS_BookStructure(AssemblyName, BookData, BookTitle, Template)
        Catch ex As Exception
            ' Any failure is printed to the console and rethrown as a new exception that carries
            ' only the message text, so the original stack trace and inner exception are not kept.
            Dim pMessage As String = String.Format("GetBookStructure: {0}", ex.Message)
            Console.WriteLine(pMessage)
            Throw New Exception(pMessage)
        End Try
    End Function

    ''' <summary>
    ''' Builds the header-section ("E") field list in a fixed order. Each field's Coord_Y comes from
    ''' the number of fields already added, 5 + Count * 21, so fields stack 21 units apart: the
    ''' first at 5, the second at 26, the third at 47. Inserting, removing or reordering an Add
    ''' shifts the position and tab index of every later field.
    ''' </summary>
    Overridable Function GetTemplateFields() As CLS_Template_Field_Collection
        Dim Fields As New CLS_Template_Field_Collection()
        ' The first two fields set no TabIndex and keep the default. From the third field on,
        ' TabIndex is Count * 4: 8 for the third field, 12 for the fourth, and so on.
        Dim Field = New CLS_Template_Fields() With {
            .Description = "Version",
            .SectionType = "E",
            .FieldType = "TEXTO",
            .FieldName = "Version",
            .Length = 10,
            .Coord_X = 5,
            .Coord_Y = 5 + (Fields.Count * 21),
            .Width = 112
        }
        Fields.Add(Field)

        Field = New CLS_Template_Fields() With {
                .Description = "IdentificadorUUID",
                .SectionType = "E",
                .FieldType = "TEXTO",
                .FieldName = "IdentificadorUUID",
                .Length = 150,
                .Coord_X = 5,
                .Coord_Y = 5 + (Fields.Count * 21),
                .Width = 112
            }
        Fields.Add(Field)

        ' FieldName is the key the book stores. Description is only a label and does not always
        ' match it; for example, the description S_NombreRemitente goes with the FieldName
        ' NombreRemitente.
        Field = New CLS_Template_Fields() With {
                .Description = "S_NumeroGuiaIdentificacion",
                .SectionType = "E",
                .FieldType = "TEXTO",
                .TabIndex = Fields.Count * 4,
                .FieldName = "S_NumeroGuiaIdentificacion",
                .Length = 50,
                .Coord_X = 5,
                .Coord_Y = 5 + (Fields.Count * 21),
                .Width = 112
            }
        Fields.Add(Field)

        Field = New CLS_Template_Fields() With {
                .Description = "S_DescripcionGuiaIdentificacion",
                .SectionType = "E",
                .FieldType = "TEXTO",
                .TabIndex = Fields.Count * 4,
                .FieldName = "S_DescripcionGuiaIdentificacion",
                .Length = 500,
                .Coord_X = 5,
                .Coord_Y = 5 + (Fields.Count * 21),
                .Width = 112
            }
        Fields.Add(Field)

        Field = New CLS_Template_Fields() With {
               .Description = "S_PesoGuiaIdentificacion",
               .SectionType = "E",
               .FieldType = "TEXTO",
               .TabIndex = Fields.Count * 4,
               .FieldName = "S_PesoGuiaIdentificacion",
               .Length = 100,
               .Coord_X = 5,
               .Coord_Y = 5 + (Fields.Count * 21),
               .Width = 112
           }
        Fields.Add(Field)
        Field = New CLS_Template_Fields() With {
               .Description = "Instrucion",
               .SectionType = "E",
               .FieldType = "TEXTO",
               .TabIndex = Fields.Count * 4,
               .FieldName = "Instruccion",
               .Length = 1000,
               .Coord_X = 5,
               .Coord_Y = 5 + (Fields.Count * 21),
               .Width = 112
           }
        Fields.Add(Field)

        Field = New CLS_Template_Fields() With {
               .Description = "S_RFCRemitente",
               .SectionType = "E",
               .FieldType = "TEXTO",
               .TabIndex = Fields.Count * 4,
               .FieldName = "S_RFCRemitente",
               .Length = 20,
               .Coord_X = 5,
               .Coord_Y = 5 + (Fields.Count * 21),
               .Width = 112
           }
        Fields.Add(Field)
        Field = New CLS_Template_Fields() With {
               .Description = "RFCPagador",
               .SectionType = "E",
               .FieldType = "TEXTO",
               .TabIndex = Fields.Count * 4,
               .FieldName = "RFCPagador",
               .Length = 20,
               .Coord_X = 5,
               .Coord_Y = 5 + (Fields.Count * 21),
               .Width = 112
           }
        Fields.Add(Field)
        ' IDRemitente, IDContratante, IDPagador and CartaPorteID are the NUMERO fields,
        ' S_TranspInternacional is the only SINO field, and all others are TEXTO.
        Field = New CLS_Template_Fields() With {
               .Description = "IDRemitente",
               .SectionType = "E",
               .FieldType = "NUMERO",
               .TabIndex = Fields.Count * 4,
               .FieldName = "IDRemitente",
               .Length = 50,
               .Coord_X = 5,
               .Coord_Y = 5 + (Fields.Count * 21),
               .Width = 112
           }
        Fields.Add(Field)
        Field = New CLS_Template_Fields() With {
               .Description = "IDContratante",
               .SectionType = "E",
               .FieldType = "NUMERO",
               .TabIndex = Fields.Count * 4,
               .FieldName = "IDContratante",
               .Length = 50,
               .Coord_X = 5,
               .Coord_Y = 5 + (Fields.Count * 21),
               .Width = 112
           }
        Fields.Add(Field)
        Field = New CLS_Template_Fields() With {
               .Description = "IDPagador",
               .SectionType = "E",
               .FieldType = "NUMERO",
               .TabIndex = Fields.Count * 4,
               .FieldName = "IDPagador",
               .Length = 50,
               .Coord_X = 5,
               .Coord_Y = 5 + (Fields.Count * 21),
               .Width = 112
           }
        Fields.Add(Field)

        ' Description and FieldName differ in spelling here, so anything that looks the field up
        ' must use the FieldName text exactly as written.
        Field = New CLS_Template_Fields() With {
               .Description = "SecuenciaEntradaOSalidaDelPais",
               .SectionType = "E",
               .FieldType = "TEXTO",
               .TabIndex = Fields.Count * 4,
               .FieldName = "SecuenciaEntraOSalidaDelPais",
               .Length = 500,
               .Coord_X = 5,
               .Coord_Y = 5 + (Fields.Count * 21),
               .Width = 112
           }
        Fields.Add(Field)
        Field = New CLS_Template_Fields() With {
               .Description = "S_NombreRemitente",
               .SectionType = "E",
               .FieldType = "TEXTO",
               .TabIndex = Fields.Count * 4,
               .FieldName = "NombreRemitente",
               .Length = 100,
               .Coord_X = 5,
               .Coord_Y = 5 + (Fields.Count * 21),
               .Width = 112
           }
        Fields.Add(Field)
        Field = New CLS_Template_Fields() With {
               .Description = "S_NumRegIdTrib",
               .SectionType = "E",
               .FieldType = "TEXTO",
               .TabIndex = Fields.Count * 4,
               .FieldName = "S_NumRegIdTrib",
               .Length = 100,
               .Coord_X = 5,
               .Coord_Y = 5 + (Fields.Count * 21),
               .Width = 112
           }
        Fields.Add(Field)

        Field = New CLS_Template_Fields() With {
              .Description = "S_ResidenciaFiscal",
              .SectionType = "E",
              .FieldType = "TEXTO",
              .TabIndex = Fields.Count * 4,
              .FieldName = "S_ResidenciaFiscal",
              .Length = 30,
              .Coord_X = 5,
              .Coord_Y = 5 + (Fields.Count * 21),
              .Width = 112
          }
        Fields.Add(Field)

        ' Typed SINO. ImportDocument writes the Boolean S_TranspInternacional of the imported
        ' entity into the summary column of the same name.
        Field = New CLS_Template_Fields() With {
             .Description = "S_TranspInternacional",
             .SectionType = "E",
             .FieldType = "SINO",
             .TabIndex = Fields.Count * 4,
             .FieldName = "S_TranspInternacional",
             .Length = 20,
             .Coord_X = 5,
             .Coord_Y = 5 + (Fields.Count * 21),
             .Width = 112
         }
        Fields.Add(Field)
        Field = New CLS_Template_Fields() With {
             .Description = "S_EntradaMercancia",
             .SectionType = "E",
             .FieldType = "TEXTO",
             .TabIndex = Fields.Count * 4,
             .FieldName = "S_EntradaMercancia",
             .Length = 50,
             .Coord_X = 5,
             .Coord_Y = 5 + (Fields.Count * 21),
             .Width = 112
         }
        Fields.Add(Field)
        Field = New CLS_Template_Fields() With {
              .Description = "S_SalidaMercancia",
              .SectionType = "E",
              .FieldType = "TEXTO",
              .TabIndex = Fields.Count * 4,
              .FieldName = "S_SalidaMercancia",
              .Length = 50,
              .Coord_X = 5,
              .Coord_Y = 5 + (Fields.Count * 21),
              .Width = 112
          }
        Fields.Add(Field)
        Field = New CLS_Template_Fields() With {
             .Description = "S_ViaEntrada",
             .SectionType = "E",
             .FieldType = "TEXTO",
             .TabIndex = Fields.Count * 4,
             .FieldName = "ViaEntrada",
             .Length = 50,
             .Coord_X = 5,
             .Coord_Y = 5 + (Fields.Count * 21),
             .Width = 112
         }
        Fields.Add(Field)
        Field = New CLS_Template_Fields() With {
             .Description = "S_ViaSalida",
             .SectionType = "E",
             .FieldType = "TEXTO",
             .TabIndex = Fields.Count * 4,
             .FieldName = "ViaSalida",
             .Length = 50,
             .Coord_X = 5,
             .Coord_Y = 5 + (Fields.Count * 21),
             .Width = 112
         }
        Fields.Add(Field)
        Field = New CLS_Template_Fields() With {
             .Description = "S_PaisOrigen",
             .SectionType = "E",
             .FieldType = "TEXTO",
             .TabIndex = Fields.Count * 4,
             .FieldName = "PaisOrigen",
             .Length = 50,
             .Coord_X = 5,
             .Coord_Y = 5 + (Fields.Count * 21),
             .Width = 112
         }
        Fields.Add(Field)
        Field = New CLS_Template_Fields() With {
             .Description = "S_PaisDestino",
             .SectionType = "E",
             .FieldType = "TEXTO",
             .TabIndex = Fields.Count * 4,
             .FieldName = "PaisDestino",
             .Length = 50,
             .Coord_X = 5,
             .Coord_Y = 5 + (Fields.Count * 21),
             .Width = 112
         }
        Fields.Add(Field)
        ' The only field drawn 50 wide instead of 112. It carries the id of the saved complement,
        ' which InsertCCartaPorteByEDI writes into the EDI entity after saving.
        Field = New CLS_Template_Fields() With {
             .Description = "CartaPorteID",
             .SectionType = "E",
             .FieldType = "NUMERO",
             .TabIndex = Fields.Count * 4,
             .FieldName = "CartaPorteID",
             .Length = 50,
             .Coord_X = 5,
             .Coord_Y = 5 + (Fields.Count * 21),
             .Width = 50
         }
        Fields.Add(Field)
        ' Receives the full cleaned XML text stored by SetDataEntityEDICartaPorte, which is why it
        ' has the largest Length in the template, 9000.
        Field = New CLS_Template_Fields() With {
             .Description = "EDICPXML",
             .SectionType = "E",
             .FieldType = "TEXTO",
             .TabIndex = Fields.Count * 4,
             .FieldName = "EDICPXML",
             .Length = 9000,
             .Coord_X = 5,
             .Coord_Y = 5 + (Fields.Count * 21),
             .Width = 112
         }
        Fields.Add(Field)

        ' The list holds 24 fields; the last one, EDICPXML, sits at Coord_Y 5 + 23 * 21 = 488.
        Return Fields

    End Function

#End Region

#Region "BAL"

#Region "Funciones compartidas o publicas"

    ''' <summary>
    ''' Exports one complement to disk. It builds the EDI tree, serializes it through
    ''' FuncionesEDICP, removes the stop attributes that do not apply, and writes the text as
    ''' CartaPorte_&lt;id&gt;.xml in the EDICartaPorte folder under the current directory. For id 42
    ''' the file is CartaPorte_42.xml, and File.WriteAllText overwrites an existing file of that
    ''' name.
    ''' </summary>
    Public Sub CreateEDIXMLFile(IdComplementoCartaPorte As Integer)
        Try
            ' Throws when the complement does not exist, so no file or folder is written for an
            ' unknown id.
            Dim EDICP As EDICartaPorte = CreateEDICCPByCCartaPorte(IdComplementoCartaPorte)
            Dim XMl As String
            XMl = FuncionesEDICP.Serialize(EDICP)
            ' DeleteXmlAttributes drops the arrival date and KMDelTramo from origin stops and the
            ' departure date from destination stops. Without this step the file keeps whatever the
            ' serializer wrote for every stop.
            XMl = DeleteXmlAttributes(XMl)

            'save xmlfile

            Dim path As String = System.IO.Path.Combine(Environment.CurrentDirectory, BookName)
            ' The target folder is created on demand. Because it depends on
            ' Environment.CurrentDirectory at call time, the output location moves if the process
            ' changes its working directory.
            If Not System.IO.Directory.Exists(path) Then
                System.IO.Directory.CreateDirectory(path)
            End If
            Dim FileN As String = String.Format("CartaPorte_{0}.xml", IdComplementoCartaPorte)
            File.WriteAllText(System.IO.Path.Combine(path, FileN), XMl)

        Catch ex As Exception
            ' Prefixes the method name and keeps the original exception as InnerException. The
            ' inner methods follow the same pattern, so messages nest, for example
            ' "CreateEDIXMLFile: CreateEDICCPByCCartaPorte: …".
            Throw New Exception(String.Format("CreateEDIXMLFile: {0}", ex.Message), ex)
        End Try
    End Sub
    ''' <summary>
    ''' Builds the EDICartaPorte object for one stored complement in fixed sections: header, route
    ''' stops, goods, vehicle and figures, then trailers or containers. Stops are numbered 1, 2, 3…
    ''' in the order of DataSet.Ubicaciones. ListOrigenes and ListDestinos record those numbers per
    ''' IDUbicacion, and the goods and vehicle sections refer to stops only through them, so the
    ''' stop section must run first.
    ''' </summary>
    Public Function CreateEDICCPByCCartaPorte(IdComplementoCartaPorte As Integer) As EDICartaPorte
        Try
            Dim DataSet As CLS_ComplementoCartaPorte_Info = CreateDataSetCartaPorte(IdComplementoCartaPorte)

            ' A missing complement is reported with its id here rather than as a null access in
            ' one of the sections below.
            If DataSet Is Nothing Then
                Throw New Exception(String.Format("El Carta Porte con Id {0} no existe, favor de verificar.", IdComplementoCartaPorte))
            End If
            Dim EDICP As New EDICartaPorte()
            ' Decides below whether the entry/exit and country block of the header is filled.
            Dim IsTranspInter As Boolean = DataSet.TransporteInternacional

            Dim Origen As New CLS_CartaPorteUbicacion_Info()
            Dim Destino As New CLS_CartaPorteUbicacion_Info()

            ' Origen receives the first non-intermediate location of type DESTINO, and Destino the
            ' first location of type ORIGEN. The header and the vehicle segment read these two
            ' variables by these names, so changing either query changes the RFCs, names,
            ' countries and sequences taken from them.
            Origen = DataSet.Ubicaciones.Where(Function(t) t.TipoUbicacion = eTipoUbicacion.DESTINO And t.Intermedio = False).ElementAtOrDefault(0)
            Destino = DataSet.Ubicaciones.Where(Function(t) t.TipoUbicacion = eTipoUbicacion.ORIGEN).ElementAtOrDefault(0)

            ' Header fields are set only when both locations were found. Otherwise the header
            ' keeps its defaults and the method continues with the route.
            If Destino IsNot Nothing And Origen IsNot Nothing Then
                With EDICP
                    ' Each value paired with a …Specified flag of False is marked as absent; the 0
                    ' or Nothing written with it is only the value field's default.
                    .IDContratante = 0
                    .IDContratanteSpecified = False
                    ' A new GUID is generated on every call, so exporting the same complement
                    ' twice gives two different IdentificadorUUID values.
                    .IdentificadorUUID = Guid.NewGuid.ToString
                    .IDPagador = 0
                    .IDPagadorSpecified = False
                    .IDRemitente = 0
                    .IDRemitenteSpecified = False
                    .Instruccion = Nothing
                    .ReferenciaGuia = Nothing
                    ' RFCContratante is taken from Origen, while the sender's name, tax
                    ' registration, residence and RFC below are taken from Destino.
                    .RFCContratante = Origen.RFC
                    .RFCPagador = Nothing
                    .SecuenciaEntradaOSalidaDelPais = 0
                    .SecuenciaEntradaOSalidaDelPaisSpecified = False
                    .S_DescripGuiaIdentificacion = 0
                    .S_DescripGuiaIdentificacionSpecified = False
                    .S_NombreRemitente = Destino.Nombre
                    .S_NumRegIdTrib = Destino.NumRegIdTrib
                    .S_PesoGuiaIdentificacion = Decimal.Zero
                    .S_PesoGuiaIdentificacionSpecified = False
                    ' ResidenciaFiscal is stored as a Cat_Pais member name and turned into its
                    ' integer value with Enum.Parse. A name that is not a Cat_Pais member throws;
                    ' a missing one gives 0 with the Specified flag False.
                    .S_ResidenciaFiscal = If(Destino.ResidenciaFiscal Is Nothing, 0,
                                                                CInt([Enum].Parse(GetType(Cat_Pais), Destino.ResidenciaFiscal)))
                    .S_ResidenciaFiscalSpecified = Destino.ResidenciaFiscal Is Nothing = False
                    .S_RFCRemitente = Destino.RFC
                    ' Version is always written as 0, whatever version the stored complement has.
                    .Version = 0

                    ' International trips fill the entry/exit block. Domestic trips set only
                    ' S_TranspInternac, to the value of the member named "No".
                    If IsTranspInter Then
                        ' At most one of entry or exit is marked Specified, chosen by
                        ' EntradaSalidaMercancia; the other keeps 0. For an ENTRADA trip,
                        ' S_EntradaMerc gets the value of the member named "Entrada" and
                        ' S_ViaEntrada gets ViaEntradaSalida, while S_ViaSalida stays Nothing.
                        .S_EntradaMerc = If(DataSet.EntradaSalidaMercancia = eEntradaSalidaMercancia.ENTRADA, CInt([Enum].Parse(GetType(EDICartaPorteS_EntradaMerc), "Entrada")), 0)
                        .S_EntradaMercSpecified = DataSet.EntradaSalidaMercancia = eEntradaSalidaMercancia.ENTRADA
                        ' S_PaisDestino is parsed from Origen's address country and S_PaisOrigen
                        ' from Destino's. Enum.Parse runs on the country name first, so an
                        ' international complement needs a valid Cat_Pais country name on both
                        ' addresses or this step throws.
                        .S_PaisDestino = CInt([Enum].Parse(GetType(Cat_Pais), Origen.Domicilio.Pais))
                        .S_PaisDestinoSpecified = Origen.Domicilio.Pais Is Nothing = False
                        .S_PaisOrigen = CInt([Enum].Parse(GetType(Cat_Pais), Destino.Domicilio.Pais))
                        .S_PaisOrigenSpecified = Destino.Domicilio.Pais Is Nothing = False
                        .S_SalidaMerc = If(DataSet.EntradaSalidaMercancia = eEntradaSalidaMercancia.SALIDA, CInt([Enum].Parse(GetType(EDICartaPorteS_EntradaMerc), "Salida")), 0)
                        .S_SalidaMercSpecified = DataSet.EntradaSalidaMercancia = eEntradaSalidaMercancia.SALIDA
                        ' The "Sí" member is looked up by name, so the accented spelling must
                        ' match the enum exactly.
                        .S_TranspInternac = CInt([Enum].Parse(GetType(EDICartaPorteS_TranspInternac), "Sí"))
                        .S_ViaEntrada = If(DataSet.EntradaSalidaMercancia = eEntradaSalidaMercancia.ENTRADA, DataSet.ViaEntradaSalida, Nothing)
                        .S_ViaSalida = If(DataSet.EntradaSalidaMercancia = eEntradaSalidaMercancia.SALIDA, DataSet.ViaEntradaSalida, Nothing)
                    Else
                        .S_TranspInternac = CInt([Enum].Parse(GetType(EDICartaPorteS_TranspInternac), "No"))
                    End If
                End With
            End If

#Region "Ubicaciones"
            ' The route node is always created, even when the header block was skipped. IDRuta,
            ' IDTarifaConvenio and Instruccion stay empty.
            EDICP.Ruta = New EDICartaPorteRuta()
            EDICP.Ruta.IDRuta = Nothing
            EDICP.Ruta.IDTarifaConvenio = Nothing
            EDICP.Ruta.Instruccion = Nothing
            ' Both lists map IDUbicacion to the stop's sequence number, stored as text and
            ' converted back to an integer where it is used. SortedList.Add throws on a duplicate
            ' key, so two origins (or two destinations) with the same IDUbicacion abort the
            ' export. Later loops visit entries in key order, not route order.
            Dim ListOrigenes As New SortedList(Of String, String)
            Dim ListDestinos As New SortedList(Of String, String)

            If DataSet.Ubicaciones IsNot Nothing Then
                Dim ListEDICPUbicacionParada As New List(Of EDICartaPorteRutaUbicacionParada)

                ' Num counts every stop, origin or destination, so sequences run 1 to N over
                ' DataSet.Ubicaciones in list order.
                Dim Num As Integer = 1
                For Each ubic In DataSet.Ubicaciones
                    Dim EDICPUbicacionParada As New EDICartaPorteRutaUbicacionParada
                    With EDICPUbicacionParada
                        .AccionRealizar = 0
                        .AccionRealizarSpecified = False
                        .DescripcionDeAccionRealizar = Nothing
                        .Instruccion = Nothing
                        ' DistanciaRecorrida is text. An empty value gives 0 with
                        ' KMDelTramoSpecified False; any other value is converted implicitly to
                        ' the numeric KMDelTramo, so non-numeric text throws.
                        .KMDelTramo = If(String.IsNullOrEmpty(ubic.DistanciaRecorrida), 0, ubic.DistanciaRecorrida)
                        .KMDelTramoSpecified = String.IsNullOrEmpty(ubic.DistanciaRecorrida) = False
                        .Latitud = 0.0
                        .LatitudSpecified = False
                        .Longitud = 0.0
                        .LongitudSpecified = False
                        ' Only destinations get an arrival time and only origins a departure time.
                        ' The other one stays Nothing, which for a date is DateTime.MinValue, and
                        ' the import in CreateCCPByEDIXMLFile treats MinValue as unset.
                        .S_FechaHoraLlegada = If(ubic.TipoUbicacion = eTipoUbicacion.DESTINO, ubic.FechaHora, Nothing)
                        .S_FechaHoraSalida = If(ubic.TipoUbicacion = eTipoUbicacion.ORIGEN, ubic.FechaHora, Nothing)
                        ' The OR/DE prefix puts the stop type into the ID itself; for origin
                        ' 123456 the ID becomes OR123456. DeleteXmlAttributes, the distance total
                        ' and the stop parsing in CreateCCPByEDIXMLFile all read the type back
                        ' from this prefix.
                        .S_IDUbicacion = If(ubic.TipoUbicacion = eTipoUbicacion.ORIGEN, "OR" & ubic.IDUbicacion, "DE" & ubic.IDUbicacion)
                        .S_NavegacionTrafico = ubic.NavegacionTrafico
                        ' NavegacionTrafico is turned into text only to test for emptiness; it is
                        ' Specified whenever that text is non-empty.
                        .S_NavegacionTraficoSpecified = String.IsNullOrEmpty(CStr(ubic.NavegacionTrafico)) = False
                        .S_NombreDestinatario = ubic.Nombre
                        .S_NombreEstacion = ubic.NombreEstacion
                        .S_NumEstacion = ubic.NumEstacion
                        .S_NumRegIdTrib = ubic.NumRegIdTrib
                        .S_ResidenciaFiscal = If(String.IsNullOrEmpty(ubic.ResidenciaFiscal), 0, CInt([Enum].Parse(GetType(Cat_Pais), ubic.ResidenciaFiscal)))
                        .S_ResidenciaFiscalSpecified = String.IsNullOrEmpty(ubic.ResidenciaFiscal) = False
                        .S_RFCDestinatario = ubic.RFC
                        .S_TipoEstacion = ubic.TipoEstacion
                        ' Stops of any other type still take a number and a place in the route,
                        ' but they enter neither list and get no Secuencia, so the goods and
                        ' vehicle sections never refer to them.
                        If ubic.TipoUbicacion = eTipoUbicacion.ORIGEN Then
                            ListOrigenes.Add(ubic.IDUbicacion, Num)
                            .Secuencia = Num
                        ElseIf ubic.TipoUbicacion = eTipoUbicacion.DESTINO Then
                            ListDestinos.Add(ubic.IDUbicacion, Num)
                            .Secuencia = Num
                        End If

                    End With
                    ' The address is converted to an EDI Domicilio by DatosDomicilio in EDI mode,
                    ' which turns blank parts into Nothing and the country name into a Cat_Pais
                    ' value; contact, e-mail and phone are not carried. ubic.Domicilio must be
                    ' present, because its members are read directly.
                    Dim aDomic As CLS_Domicilio_Info = ubic.Domicilio
                    EDICPUbicacionParada.DatoContacto = New Domicilio()
                    EDICPUbicacionParada.DatoContacto = DatosDomicilio(Nothing,
                                                                        Nothing,
                                                                        aDomic.Calle,
                                                                        aDomic.CodigoPostal,
                                                                        aDomic.Colonia,
                                                                        aDomic.Estado,
                                                                        aDomic.Localidad,
                                                                        aDomic.Municipio,
                                                                        aDomic.NumeroExterior,
                                                                        aDomic.NumeroInterior,
                                                                        aDomic.Pais,
                                                                        aDomic.Referencia,
                                                                        "",
                                                                        True)
                    ListEDICPUbicacionParada.Add(EDICPUbicacionParada)
                    Num += 1
                Next
                ' Stops are attached in the same order in which they were numbered.
                EDICP.Ruta.UbicacionParada = ListEDICPUbicacionParada.ToArray
            End If
#End Region

#Region "Mercancia"
            ' Each goods item produces one goods node plus a list of pickup and delivery entries
            ' keyed by stop sequence.
            If DataSet?.Mercancias IsNot Nothing Then
                Dim NumE = 0
                Dim ListEDICPRutaMercancia As New List(Of EDICartaPorteRutaMercancia)
                Dim ListSeriesLotes As New List(Of EDICartaPorteRutaMercanciaMercanciaUbicacionSeriesLotes)
                Dim Um As String = ""
                Dim Largo, Alto, Ancho As Decimal

                For Each mercancia In DataSet.Mercancias
                    ' Unit and dimensions are reset for every item, so values from one item never
                    ' carry over to the next.
                    Um = ""
                    Largo = 0 : Alto = 0 : Ancho = 0
                    ' Dimensiones is read as three parts split by "/", the third holding both
                    ' width and unit. For "30/20/10cm", Largo is 30, Alto is 20, Ancho is 10 after
                    ' removing non-digits, and Um is "cm" after removing non-letters. Strings of
                    ' five characters or fewer are ignored and leave all three at 0, which also
                    ' leaves the dimension flags False.
                    If Not String.IsNullOrEmpty(mercancia.Dimensiones) AndAlso mercancia.Dimensiones.Length > 5 Then
                        Um = Regex.Replace(mercancia.Dimensiones.Split("/"c).ElementAtOrDefault(2), "[^a-zA-Z]", "")
                        Largo = CDec(mercancia.Dimensiones.Split("/"c).ElementAtOrDefault(0))
                        Alto = CDec(mercancia.Dimensiones.Split("/"c).ElementAtOrDefault(1))
                        Ancho = CDec(Regex.Replace(mercancia.Dimensiones.Split("/"c).ElementAtOrDefault(2), "[^0-9]", ""))
                    End If

                    Dim EDICPRutaMercancia As New EDICartaPorteRutaMercancia()
                    With EDICPRutaMercancia
                        .CodigoCliente = Nothing
                        .CodigoDUN = Nothing
                        ' CodigoEAN carries the goods Clave; the import maps it back to Clave.
                        .CodigoEAN = mercancia.Clave
                        .CodigoProveedor = Nothing
                        .DimensionAltura = Alto
                        .DimensionAlturaSpecified = Alto > 0
                        .DimensionAncho = Ancho
                        .DimensionAnchoSpecified = Ancho > 0
                        .DimensionLargo = Largo
                        .DimensionLargoSpecified = Largo > 0
                        .S_BienesTransp = mercancia.BienesTransportados
                        .S_ClaveSTCC = mercancia.ClaveSTCC
                        .S_ClaveUnidad = mercancia.ClaveUnidad
                        .S_CveMaterialPeligroso = mercancia.CveMaterialPeligroso
                        .S_Descripcion = mercancia.Descripcion
                        .S_DescripEmbalaje = mercancia.DescripcionEmbalaje
                        .S_Embalaje = mercancia.Embalaje
                        .S_FraccionArancelaria = mercancia.FraccionArancelaria
                        ' MaterialPeligroso always gets the "Sí" or "No" member value but is
                        ' Specified only when true, so "No" is treated as absent. On import an
                        ' absent flag triggers a catalog lookup by BienesTransportados.
                        .S_MaterialPeligroso = If(mercancia.MaterialPeligroso, CInt([Enum].Parse(GetType(EDICartaPorteRutaMercanciaS_MaterialPeligroso), "Sí")), CInt([Enum].Parse(GetType(EDICartaPorteRutaMercanciaS_MaterialPeligroso), "No")))
                        .S_MaterialPeligrosoSpecified = If(mercancia.MaterialPeligroso, True, False)
                        ' Moneda must be a Cat_Moneda member name. Blank leaves 0 and unspecified;
                        ' an unknown name throws.
                        .S_Moneda = If(String.IsNullOrEmpty(mercancia.Moneda), 0, CInt([Enum].Parse(GetType(Cat_Moneda), mercancia.Moneda)))
                        .S_MonedaSpecified = If(String.IsNullOrEmpty(mercancia.Moneda), False, True)
                        .S_Unidad = If(Not String.IsNullOrEmpty(mercancia.Unidad), mercancia.Unidad, Nothing)
                        ' UUIDComercioExterior is passed only when it has at least 10 characters;
                        ' shorter values are dropped.
                        .S_UUIDComercioExt = If(Not String.IsNullOrEmpty(mercancia.UUIDComercioExterior) AndAlso mercancia.UUIDComercioExterior.Length >= 10, mercancia.UUIDComercioExterior, Nothing)
                        .S_ValorMercancia = If(mercancia.ValorMercancia > 0, mercancia.ValorMercancia, Decimal.Zero)
                        ' The flag tests the text form of ValorMercancia rather than its amount,
                        ' so a value of 0 still counts as specified.
                        .S_ValorMercanciaSpecified = Not String.IsNullOrEmpty(CStr(mercancia.ValorMercancia))
                        .UnidadDimension = If(String.IsNullOrEmpty(Um), Nothing, Um)
                        .S_PesoEnKg = If(mercancia.PesoEnKg > 0, mercancia.PesoEnKg, Decimal.Zero)
                        ' Piece counts and gross, net and tare weights are exported only when the
                        ' complement has maritime transport data. They come from DetalleMercancia,
                        ' which must then be present, and each is flagged with the same text test
                        ' as ValorMercancia.
                        If DataSet.Transporte.TransporteMaritimo IsNot Nothing Then
                            .S_NumPiezas = CInt(If(mercancia.DetalleMercancia.NumPiezas > 0, mercancia.DetalleMercancia.NumPiezas, Decimal.Zero))
                            .S_NumPiezasSpecified = Not String.IsNullOrEmpty(CStr(mercancia.DetalleMercancia.NumPiezas))
                            .S_PesoBruto = If(mercancia.DetalleMercancia.PesoBruto > 0, mercancia.DetalleMercancia.PesoBruto, Decimal.Zero)
                            .S_PesoBrutoSpecified = Not String.IsNullOrEmpty(CStr(mercancia.DetalleMercancia.PesoBruto))
                            .S_PesoNeto = If(mercancia.DetalleMercancia.PesoNeto > 0, mercancia.DetalleMercancia.PesoNeto, Decimal.Zero)
                            .S_PesoNetoSpecified = Not String.IsNullOrEmpty(CStr(mercancia.DetalleMercancia.PesoNeto))
                            .S_PesoTara = If(mercancia.DetalleMercancia.PesoTara > 0, mercancia.DetalleMercancia.PesoTara, Decimal.Zero)
                            .S_PesoTaraSpecified = Not String.IsNullOrEmpty(CStr(mercancia.DetalleMercancia.PesoTara))
                            .S_UnidadPeso = If(Not String.IsNullOrEmpty(mercancia.DetalleMercancia.UnidadPeso), mercancia.DetalleMercancia.UnidadPeso, Nothing)
                        End If
                    End With

                    ' Builds the item's pickup and delivery entries: for each origin, one pickup
                    ' of the full Cantidad at that origin's sequence, followed by one delivery
                    ' entry per destination.
                    Dim ListEDICPMercanciaUbicacion As New List(Of EDICartaPorteRutaMercanciaMercanciaUbicacion)
                    Dim EDICPMercanciaUbicacion As New EDICartaPorteRutaMercanciaMercanciaUbicacion()
                    ' Cantidad is a running remainder shared by every origin and destination of
                    ' this item; it is not reset between origins.
                    Dim Cantidad As Decimal = mercancia.Cantidad
                    For Each Item In ListOrigenes
                        EDICPMercanciaUbicacion = New EDICartaPorteRutaMercanciaMercanciaUbicacion()
                        With EDICPMercanciaUbicacion
                            .CantiadAEntregar = Decimal.Zero
                            .CantiadAEntregarSpecified = False
                            .CantidadARecoger = mercancia.Cantidad
                            .CantidadARecogerSpecified = True
                            .Secuencia = CInt(Item.Value)
                        End With
                        ListEDICPMercanciaUbicacion.Add(EDICPMercanciaUbicacion)

                        For Each Dest In ListDestinos
                            ' Looks up how much of the item moves from this origin to this
                            ' destination, or 0 when there is no entry. The remainder drops by
                            ' that amount, and a destination without its own entry receives the
                            ' whole remainder. Example: Cantidad 100, D1 listed with 40, D2 not
                            ' listed. D1 gets 40 and the remainder becomes 60; D2 gets 60 and the
                            ' remainder stays 60.
                            Dim CantidadDestino As Decimal = mercancia.CantidadesTransportadas.Where(Function(t) t.IDDestino = Dest.Key And Item.Key = t.IDOrigen).Select(Function(s) s.CantidadTransporta).ElementAtOrDefault(0)
                            Cantidad = Cantidad - CantidadDestino
                            EDICPMercanciaUbicacion = New EDICartaPorteRutaMercanciaMercanciaUbicacion()
                            With EDICPMercanciaUbicacion
                                If CantidadDestino = 0 Then
                                    .CantiadAEntregar = Cantidad
                                Else
                                    .CantiadAEntregar = CantidadDestino
                                End If
                                ' A delivery is flagged as present if either amount is positive.
                                ' Once the remainder reaches 0, a destination without its own
                                ' entry is written with 0 and left unspecified.
                                .CantiadAEntregarSpecified = CantidadDestino > 0 OrElse Cantidad > 0
                                .CantidadARecoger = Decimal.Zero
                                .CantidadARecogerSpecified = False
                                .Secuencia = CInt(Dest.Value)
                            End With
                            ListEDICPMercanciaUbicacion.Add(EDICPMercanciaUbicacion)
                        Next
                    Next

                    ' One SeriesLotes node per item. It carries only the first pedimento number,
                    ' when the item has pedimentos, and its quantities stay unspecified.
                    Dim EDICPMercanciaUbicacionSeriesLotes As New EDICartaPorteRutaMercanciaMercanciaUbicacionSeriesLotes()
                    With EDICPMercanciaUbicacionSeriesLotes
                        .SerieLote = Nothing
                        If mercancia?.Pedimentos IsNot Nothing Then
                            .S_Pedimento = mercancia.Pedimentos(0).Pedimento
                        End If
                        .CantidadAEntregar = Decimal.Zero
                        .CantidadAEntregarSpecified = False
                        .CantidadARecoger = Decimal.Zero
                        .CantidadARecogerSpecified = False
                    End With
                    ListEDICPRutaMercancia.Add(EDICPRutaMercancia)
                    ListSeriesLotes.Add(EDICPMercanciaUbicacionSeriesLotes)
                    ' Mercancias is rebuilt from the list on every pass. ToArray copies
                    ' references, so the array holds the same goods objects as the list, and
                    ' setting MercanciaUbicacion at index NumE survives the next rebuild. NumE
                    ' must therefore stay equal to the item's position in ListEDICPRutaMercancia.
                    EDICP.Ruta.Mercancias = ListEDICPRutaMercancia.ToArray
                    EDICP.Ruta.Mercancias(NumE).MercanciaUbicacion = ListEDICPMercanciaUbicacion.ToArray
                    ' The lot node is attached only to the item's first pickup/delivery entry, and
                    ' only when a pedimento was found.
                    If EDICPMercanciaUbicacionSeriesLotes.S_Pedimento IsNot Nothing AndAlso ListEDICPMercanciaUbicacion.Count > 0 Then
                        EDICP.Ruta.Mercancias(NumE).MercanciaUbicacion(0).SeriesLotes = {EDICPMercanciaUbicacionSeriesLotes}
                    End If
                    NumE = NumE + 1
                Next
            End If
#End Region

#Region "Autotransporte"

            'Tramo 1
            Dim TramoUnidadesVehiculos As New List(Of EDICartaPorteRutaTramoUnidadVehiculo)
            ' The route gets a single segment. SecuenciaDestino is the sequence that ListDestinos
            ' holds for Origen, a DESTINO location, and SecuenciaOrigen the one ListOrigenes holds
            ' for Destino, an ORIGEN location. Indexing with (0) throws when the id is not in the
            ' list; the stored text converts to the integer sequence.
            Dim EDICPRutaTramoUnidadVehiculo As New EDICartaPorteRutaTramoUnidadVehiculo()

            With EDICPRutaTramoUnidadVehiculo
                .SecuenciaDestino = ListDestinos.Where(Function(t) t.Key = Origen.IDUbicacion).Select(Function(s) s.Value)(0)
                .SecuenciaOrigen = ListOrigenes.Where(Function(t) t.Key = Destino.IDUbicacion).Select(Function(s) s.Value)(0)
                ' S_CvesTransporte is left empty when FiguraCveTransporte is blank or equals "05";
                ' any other code is copied as is.
                .S_CvesTransporte = If(String.IsNullOrEmpty(DataSet.FiguraCveTransporte) OrElse DataSet.FiguraCveTransporte = "05", Nothing, DataSet.FiguraCveTransporte)

            End With
            TramoUnidadesVehiculos.Add(EDICPRutaTramoUnidadVehiculo)
            EDICP.Ruta.TramoUnidadVehiculo = TramoUnidadesVehiculos.ToArray

            ''Unidades Vehículos
            Dim UnidadesVehiculos As New List(Of EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculo)
            ' Exactly one vehicle unit, with Tipo 0, is created. CreateCCPByEDIXMLFile maps Tipo 0
            ' back to transport type 1 and builds FiguraCveTransporte "01" from it.
            Dim UnidadVehiculo As New EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculo()
            With UnidadVehiculo
                .Tipo = 0
                .IDUnidadVehiculo = Nothing
            End With
            UnidadesVehiculos.Add(UnidadVehiculo)
            ' Later sections write into UnidadesVehiculos(0) of TramoUnidadVehiculo(0), so this
            ' unit and segment must exist before them.
            EDICP.Ruta.TramoUnidadVehiculo(0).UnidadesVehiculos = UnidadesVehiculos.ToArray

            'Autotransporte federal '2 nodos
            If DataSet.Transporte?.AutotransporteFederal IsNot Nothing Then
                ' Federal road data fills the AutotransporteFederal and Seguros nodes of unit 0,
                ' the only unit created above.
                Dim EDICPAutoTransporteFederal As New EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoAutotransporteFederal()
                Dim EDICPFederal As CLS_CartaPorteAutoTransporteFederal_Info = DataSet.Transporte.AutotransporteFederal
                Dim EDICPSrguros As New EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoSeguros
                With EDICPAutoTransporteFederal
                    .S_AnioModeloVM = If(EDICPFederal.AnioModeloVM > 0, EDICPFederal.AnioModeloVM, Decimal.Zero)
                    .S_ConfigVehicular = EDICPFederal.ConfigVehicular
                    ' ParteTransporte is the first part of the first owner. When there are no
                    ' owners, or that owner has no parts, it stays Nothing.
                    .S_ParteTransporte = If(DataSet.FiguraTransporte.Propietarios Is Nothing OrElse DataSet.FiguraTransporte?.Propietarios(0).PartesTransporte Is Nothing, Nothing, DataSet.FiguraTransporte?.Propietarios(0)?.PartesTransporte(0)?.ParteTransporte)
                    ' A permit of TPXX00 (compared ignoring case and surrounding spaces) with a
                    ' blank number gets a fixed explanatory text as its number;
                    ' SetMediosTransporte applies the same rule on import. PermisoSCT must not be
                    ' Nothing, since Trim is called on it.
                    If (EDICPFederal.PermisoSCT.Trim().Equals("TPXX00", StringComparison.OrdinalIgnoreCase) AndAlso String.IsNullOrWhiteSpace(EDICPFederal.NumPermisoSCT)) Then
                        .S_NumPermisoSCT = "Permiso no contemplado en el catálogo"
                    Else
                        .S_NumPermisoSCT = EDICPFederal.NumPermisoSCT
                    End If
                    .S_PermSCT = EDICPFederal.PermisoSCT
                    .S_PlacaVM = EDICPFederal.PlacaVM

                End With

                With EDICPSrguros
                    .S_AseguraCarga = DataSet.Transporte.AutotransporteFederal.AseguraCarga
                    .S_AseguraMedAmbiente = DataSet.Transporte.AutotransporteFederal.AseguraMedAmbiente
                    .S_AseguraRespCivil = DataSet.Transporte.AutotransporteFederal.AseguraRespCivil
                    .S_PolizaCarga = DataSet.Transporte.AutotransporteFederal.PolizaCarga
                    .S_PolizaMedAmbiente = DataSet.Transporte.AutotransporteFederal.PolizaMedAmbiente
                    .S_PolizaRespCivil = DataSet.Transporte.AutotransporteFederal.PolizaRespCivil
                    .S_PrimaSeguro = DataSet.Transporte.AutotransporteFederal.PrimaSeguro
                    ' The insurance premium is Specified only when it is greater than 0.
                    .S_PrimaSeguroSpecified = DataSet.Transporte.AutotransporteFederal.PrimaSeguro > 0

                End With
                EDICP.Ruta.TramoUnidadVehiculo(0).UnidadesVehiculos(0).Seguros = EDICPSrguros
                EDICP.Ruta.TramoUnidadVehiculo(0).UnidadesVehiculos(0).AutotransporteFederal = EDICPAutoTransporteFederal
            End If

            'Transporte Marítimo '2 nodos
            If DataSet.Transporte?.TransporteMaritimo IsNot Nothing Then

                ' Maritime data goes into the same unit 0, so a complement with both federal and
                ' maritime data gets both nodes on that unit.
                Dim EDICPMaritimo As CLS_CartaPorteTransporteMaritimo_Info = DataSet.Transporte.TransporteMaritimo
                Dim EDICPSrguros As New EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoSeguros
                Dim EDICPTransporteMaritimo As New EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoTransporteMaritimo()

                With EDICPTransporteMaritimo
                    .S_AnioEmbarcacion = EDICPMaritimo.AnioEmbarcacion
                    ' Year, draft, length and beam are tested as text; each is Specified when its
                    ' text is non-empty.
                    .S_AnioEmbarcacionSpecified = String.IsNullOrEmpty(EDICPMaritimo.AnioEmbarcacion) = False
                    .S_Calado = EDICPMaritimo.Calado
                    .S_CaladoSpecified = String.IsNullOrEmpty(EDICPMaritimo.Calado) = False
                    .S_Eslora = EDICPMaritimo.Eslora
                    .S_EsloraSpecified = String.IsNullOrEmpty(EDICPMaritimo.Eslora) = False
                    .S_LineaNaviera = EDICPMaritimo.LineaNaviera
                    .S_Manga = EDICPMaritimo.Manga
                    .S_MangaSpecified = String.IsNullOrEmpty(EDICPMaritimo.Manga) = False
                    .S_Matricula = EDICPMaritimo.Matricula
                    ' NacionalidadEmbarcacion must be a Cat_Pais member name. There is no blank
                    ' guard, so Nothing or an unknown name throws.
                    .S_NacionalidadEmbarc = CInt([Enum].Parse(GetType(Cat_Pais), EDICPMaritimo.NacionalidadEmbarcacion))
                    .S_NombreAgenteNaviero = EDICPMaritimo.NombreAgenteNaviero
                    .S_NombreEmbarc = EDICPMaritimo.NombreEmbarcacion
                    .S_NumAutorizacionNaviero = EDICPMaritimo.NumAutorizacionNaviero
                    .S_NumCertITC = EDICPMaritimo.NumeroCertificadoITC
                    .S_NumConocEmbarc = EDICPMaritimo.NumConocimientoEmbarque
                    .S_NumeroOMI = EDICPMaritimo.NumeroOMI
                    .S_NumPermisoSCT = EDICPMaritimo.NumPermisoSCT
                    .S_NumViaje = EDICPMaritimo.NumViaje
                    ' ParteTransporte follows the same first-owner, first-part rule as the federal
                    ' node.
                    .S_ParteTransporte = If(DataSet.FiguraTransporte.Propietarios IsNot Nothing AndAlso DataSet.FiguraTransporte.Propietarios(0).PartesTransporte IsNot Nothing, DataSet.FiguraTransporte.Propietarios(0).PartesTransporte(0).ParteTransporte, Nothing)
                    .S_PermSCT = EDICPMaritimo.PermisoSCT
                    ' TipoCarga is a Cat_ClaveTipoCarga member name. Blank gives 0 and an unknown
                    ' name throws.
                    .S_TipoCarga = If(String.IsNullOrEmpty(EDICPMaritimo.TipoCarga), 0, CInt([Enum].Parse(GetType(Cat_ClaveTipoCarga), EDICPMaritimo.TipoCarga)))
                    .S_TipoEmbarcacion = EDICPMaritimo.TipoEmbarcacion
                    .S_UnidadesDeArqBruto = EDICPMaritimo.UnidadesArqueoBruto

                End With

                ' After this block the figures are attached to the same unit, always and whatever
                ' the transport type. SetFigurasTransporteEDI reads FiguraTransporte's lists
                ' directly, so FiguraTransporte must not be Nothing.
                EDICP.Ruta.TramoUnidadVehiculo(0).UnidadesVehiculos(0).TransporteMaritimo = EDICPTransporteMaritimo
            End If

            ' Figura de Transporte '4 nodos '8nodos
            EDICP.Ruta.TramoUnidadVehiculo(0).UnidadesVehiculos(0).TipoFigura = SetFigurasTransporteEDI(DataSet.FiguraTransporte).ToArray

#End Region

#Region "Remolque"

            'Remolque o Contenedor
            If DataSet.Transporte?.AutotransporteFederal?.Remolques?.Count > 0 Then

                ' Only the first trailer is exported. A single trailer/container node is created,
                ' its ParteTransporte taken from the first owner's first part, and it receives the
                ' subtype and plate of Remolques(0). The guarding test skips this block when there
                ' is no federal data or no trailers.
                Dim ListEDICPRemolqueContenedorBarcaza As New List(Of EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcaza)
                Dim EDICPRemolqueContenedorBarcaza As New EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcaza()
                Dim EDICPRemolqueAutoTransporteFederal As EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcazaRemolqueAutoTransporteFederal
                Dim Num As Integer
                '3 Nodo
                With EDICPRemolqueContenedorBarcaza
                    .IDUnidad = Nothing
                    .Tipo = 0
                    .S_ParteTransporte = If(DataSet.FiguraTransporte?.Propietarios Is Nothing OrElse DataSet.FiguraTransporte?.Propietarios(0)?.PartesTransporte Is Nothing, Nothing, DataSet.FiguraTransporte?.Propietarios(0)?.PartesTransporte(0)?.ParteTransporte)
                End With
                ListEDICPRemolqueContenedorBarcaza.Add(EDICPRemolqueContenedorBarcaza)
                ' The node must be attached to the array before the federal trailer data is set
                ' through index (0) below.
                EDICP.Ruta.TramoUnidadVehiculo(0).RemolquesContenedores = ListEDICPRemolqueContenedorBarcaza.ToArray

                EDICPRemolqueAutoTransporteFederal = New EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcazaRemolqueAutoTransporteFederal()
                Num = 0

                With EDICPRemolqueAutoTransporteFederal
                    .S_SubTipoRem = DataSet.Transporte.AutotransporteFederal.Remolques(0).SubTipoRemolque
                    .S_Placa = DataSet.Transporte.AutotransporteFederal.Remolques(0).Placa
                End With
                EDICP.Ruta.TramoUnidadVehiculo(0).RemolquesContenedores(0).RemolqueAutoTransporteFederal = EDICPRemolqueAutoTransporteFederal

            End If

            'Contenedor Marítimo '2 nodos '4 Nodos
            If DataSet.Transporte?.TransporteMaritimo IsNot Nothing Then
                ' For maritime transport a new one-element RemolquesContenedores array replaces
                ' any array assigned above, so when both federal trailers and maritime data are
                ' present only the container entry remains. Only Contenedores(0) is exported, so
                ' that list needs at least one item.
                Dim EDICPBarcazaMaritimo As New EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcazaBarcazaMaritimo
                Dim ListEDICPRemolqueContenedorBarcaza As New List(Of EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcaza)

                EDICPBarcazaMaritimo.Matricula = Nothing

                EDICPBarcazaMaritimo.ContenedorMaritimo = New EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcazaBarcazaMaritimoContenedorMaritimo()

                ListEDICPRemolqueContenedorBarcaza.Add(New EDICartaPorteRutaTramoUnidadVehiculoRemolqueContenedorBarcaza())
                EDICP.Ruta.TramoUnidadVehiculo(0).RemolquesContenedores = ListEDICPRemolqueContenedorBarcaza.ToArray

                With EDICPBarcazaMaritimo.ContenedorMaritimo
                    .S_MatriculaContenedor = DataSet.Transporte.TransporteMaritimo.Contenedores(0).MatriculaContenedor
                    .S_NumPrecinto = DataSet.Transporte.TransporteMaritimo.Contenedores(0).NumPrecinto
                    .S_TipoContenedor = DataSet.Transporte.TransporteMaritimo.Contenedores(0).TipoContenedor
                End With
                ' The barge node is attached after being filled; it is a reference, so the earlier
                ' array assignment already holds the element it is set on.
                EDICP.Ruta.TramoUnidadVehiculo(0).RemolquesContenedores(0).BarcazaMaritimo = EDICPBarcazaMaritimo
            End If

#End Region

            ' The object is returned unserialized; CreateEDIXMLFile serializes it and cleans the
            ' stop attributes.
            Return EDICP
        Catch ex As Exception
            Throw New Exception(String.Format("CreateEDICCPByCCartaPorte: {0}", ex.Message), ex)
        End Try
    End Function

    ''' <summary>
    ''' Removes from every UbicacionParada element the attributes that do not apply to its stop
    ''' type, as read from S_IDUbicacion. IDs containing "OR" lose S_FechaHoraLlegada and
    ''' KMDelTramo; IDs containing "DE" lose S_FechaHoraSalida. RemoveNamedItem ignores names that
    ''' are absent, so running the method twice gives the same text. Blank input returns Nothing.
    ''' </summary>
    Public Shared Function DeleteXmlAttributes(EDIXML As String) As String
        If Not String.IsNullOrWhiteSpace(EDIXML) Then
            ' The text is encoded as UTF-8 bytes so XmlDocument.Load can read it from a stream,
            ' and InnerXml is returned as the cleaned text.
            Using RDR As New MemoryStream(Encoding.UTF8.GetBytes(EDIXML))
                Dim xmlDOC As XmlDocument = New XmlDocument()
                xmlDOC.Load(RDR)
                Dim nodeListUbicacionParada = xmlDOC.GetElementsByTagName("UbicacionParada")
                For Each ubicParada As XmlNode In nodeListUbicacionParada
                    Dim atrUbic As XmlNode = ubicParada.Attributes.GetNamedItem("S_IDUbicacion")
                    ' Every stop must carry S_IDUbicacion, because its Value is read without a
                    ' null check. An ID containing both prefixes is handled as an origin, since
                    ' "OR" is tested first.
                    If atrUbic.Value.Contains("OR") Then
                        ubicParada.Attributes.RemoveNamedItem("S_FechaHoraLlegada")
                        ubicParada.Attributes.RemoveNamedItem("KMDelTramo")

                    ElseIf atrUbic.Value.Contains("DE") Then
                        ubicParada.Attributes.RemoveNamedItem("S_FechaHoraSalida")
                    End If

                Next
                Return xmlDOC.InnerXml
            End Using
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Applies the same cleanup to a file in place, reading and rewriting its whole text. A file
    ''' that does not exist is left alone.
    ''' </summary>
    Public Shared Sub DeleteXmlAttributes(EDIXMLFileInfo As FileInfo)
        If EDIXMLFileInfo.Exists Then
            Dim EDICPXML As String = File.ReadAllText(EDIXMLFileInfo.FullName, Encoding.UTF8)
            EDICPXML = DeleteXmlAttributes(EDICPXML)
            File.WriteAllText(EDIXMLFileInfo.FullName, EDICPXML)
        End If
    End Sub

    ''' <summary>
    ''' Flattens the four figure lists into one list of EDI TipoFigura nodes, in the order
    ''' operators, owners, lessees, notified parties, tagged S_TipoFigura "1" to "4" respectively.
    ''' SetFigurasTransporteCCP dispatches on these tags, so the numbers must match on both sides.
    ''' Figura itself must not be Nothing; each inner list may be.
    ''' </summary>
    Private Function SetFigurasTransporteEDI(Figura As CLS_ComplementoCartaPorte_Info.CLS_FiguraTransporte_Info) As List(Of EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoTipoFigura)
        Try

            Dim ListEdicpFigura As New List(Of EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoTipoFigura)
            Dim EDICPFigura As New EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoTipoFigura()
            If Figura.Operadores IsNot Nothing Then
                For Each Operador As CLS_CartaPorteOperador_Info In Figura.Operadores
                    EDICPFigura = New EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoTipoFigura()

                    With EDICPFigura
                        .S_NombreFigura = Operador.Nombre
                        .S_NumRegIdTribFigura = Operador.NumRegIdTrib
                        ' Residence is written only for foreigners. The flag starts False and
                        ' becomes True together with the value when Extranjero is set.
                        .S_ResidenciaFiscalFiguraSpecified = False
                        .S_RFCFigura = Operador.RFC
                        .S_TipoFigura = "1"
                        ' Operators are the only figures given a licence number.
                        .S_NumLicencia = Operador.NumLicencia
                        If Operador.Extranjero = True Then
                            .S_ResidenciaFiscalFigura = Operador.ResidenciaFiscal
                            .S_ResidenciaFiscalFiguraSpecified = True
                        End If
                    End With
                    Dim OpeDomic As CLS_Domicilio_Info = Operador.Domicilio
                    ' Addresses go through DatosDomicilio in EDI mode with empty contact, e-mail
                    ' and phone, which it turns into Nothing. A figure without an address gets no
                    ' DatoContacto.
                    EDICPFigura.DatoContacto = If(OpeDomic IsNot Nothing, DatosDomicilio("", "", OpeDomic.Calle, OpeDomic.CodigoPostal, OpeDomic.Colonia, OpeDomic.Estado, OpeDomic.Localidad, OpeDomic.Municipio, OpeDomic.NumeroExterior, OpeDomic.NumeroInterior, OpeDomic.Pais, OpeDomic.Referencia, "", True), Nothing)
                    ListEdicpFigura.Add(EDICPFigura)
                Next

            End If

            If Figura.Propietarios IsNot Nothing Then
                EDICPFigura = New EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoTipoFigura()

                For Each Propietario As CLS_CartaPortePropietario_Info In Figura.Propietarios
                    EDICPFigura = New EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoTipoFigura()

                    With EDICPFigura
                        .S_NombreFigura = Propietario.Nombre
                        .S_NumRegIdTribFigura = Propietario.NumRegIdTrib
                        .S_ResidenciaFiscalFiguraSpecified = False
                        .S_RFCFigura = Propietario.RFC
                        ' Owners, lessees and notified parties follow the operator pattern, with
                        ' their own tag and no licence number.
                        .S_TipoFigura = "2"

                        If Propietario.Extranjero = True Then
                            .S_ResidenciaFiscalFigura = Propietario.ResidenciaFiscal
                            .S_ResidenciaFiscalFiguraSpecified = True
                        End If
                    End With

                    Dim PropDomic As CLS_Domicilio_Info = Propietario.Domicilio
                    EDICPFigura.DatoContacto = If(PropDomic IsNot Nothing, DatosDomicilio("", "", PropDomic.Calle, PropDomic.CodigoPostal, PropDomic.Colonia, PropDomic.Estado, PropDomic.Localidad, PropDomic.Municipio, PropDomic.NumeroExterior, PropDomic.NumeroInterior, PropDomic.Pais, PropDomic.Referencia, "", True), Nothing)
                    ListEdicpFigura.Add(EDICPFigura)

                Next

            End If

            If Figura.Arrendatarios IsNot Nothing Then
                EDICPFigura = New EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoTipoFigura
                For Each Arrendatario As CLS_CartaPorteArrendatario_Info In Figura.Arrendatarios
                    EDICPFigura = New EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoTipoFigura()
                    With EDICPFigura
                        .S_NombreFigura = Arrendatario.Nombre
                        .S_NumRegIdTribFigura = Arrendatario.NumRegIdTrib
                        .S_ResidenciaFiscalFiguraSpecified = False
                        .S_RFCFigura = Arrendatario.RFC
                        .S_TipoFigura = "3"
                        If Arrendatario.Extranjero = True Then
                            .S_ResidenciaFiscalFigura = Arrendatario.ResidenciaFiscal
                            .S_ResidenciaFiscalFiguraSpecified = True
                        End If
                    End With

                    Dim ArredDomic As CLS_Domicilio_Info = Arrendatario.Domicilio
                    EDICPFigura.DatoContacto = If(ArredDomic IsNot Nothing, DatosDomicilio("", "", ArredDomic.Calle, ArredDomic.CodigoPostal, ArredDomic.Colonia, ArredDomic.Estado, ArredDomic.Localidad, ArredDomic.Municipio, ArredDomic.NumeroExterior, ArredDomic.NumeroInterior, ArredDomic.Pais, ArredDomic.Referencia, "", True), Nothing)
                    ListEdicpFigura.Add(EDICPFigura)
                Next

            End If

            If Figura.Notificados IsNot Nothing Then
                EDICPFigura = New EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoTipoFigura
                For Each Notificado As CartaPorteCore.EntityObjects.CLS_CartaPorteNotificado_Info In Figura.Notificados
                    EDICPFigura = New EDICartaPorteRutaTramoUnidadVehiculoUnidadVehiculoTipoFigura()
                    With EDICPFigura
                        .S_NombreFigura = Notificado.Nombre
                        .S_NumRegIdTribFigura = Notificado.NumRegIdTrib
                        .S_ResidenciaFiscalFiguraSpecified = False
                        .S_RFCFigura = Notificado.RFC
                        .S_TipoFigura = "4"
                        If Notificado.Extranjero = True Then
                            .S_ResidenciaFiscalFigura = Notificado.ResidenciaFiscal
                            .S_ResidenciaFiscalFiguraSpecified = True
                        End If
                    End With

                    Dim NotificadoDomic As CLS_Domicilio_Info = Notificado.Domicilio
                    EDICPFigura.DatoContacto = If(NotificadoDomic IsNot Nothing, DatosDomicilio("", "", NotificadoDomic.Calle, NotificadoDomic.CodigoPostal, NotificadoDomic.Colonia, NotificadoDomic.Estado, NotificadoDomic.Localidad, NotificadoDomic.Municipio, NotificadoDomic.NumeroExterior, NotificadoDomic.NumeroInterior, NotificadoDomic.Pais, NotificadoDomic.Referencia, "", True), Nothing)
                    ListEdicpFigura.Add(EDICPFigura)

                Next
            End If

            ' An empty list is returned when all four inner lists are Nothing.
            Return ListEdicpFigura

        Catch ex As Exception
            ' The wrapper message uses the label FiguraTransporte rather than the method name.
            Throw New Exception(String.Format("FiguraTransporte: {0}", ex.Message), ex)
        End Try
    End Function


#End Region
#Region "Funciones Importar"
    ''' <summary>
    ''' Import entry point for a file path. It reads the text, parses it keeping whitespace, cleans
    ''' the attributes with applyXMLFormat and converts the result with the XDocument overload,
    ''' returning whatever that overload returns, including Nothing.
    ''' </summary>
    Public Function CreateCCPByEDIXMLFile(EDICPXMLPath As String) As CLS_ComplementoCartaPorte_Info
        Try
            Dim EDICPXML2 As String = File.ReadAllText(EDICPXMLPath)

            Dim EDICPXML As XDocument = XDocument.Parse(EDICPXML2, LoadOptions.PreserveWhitespace)

            Return CreateCCPByEDIXMLFile(applyXMLFormat(EDICPXML))
        Catch ex As Exception
            Throw New Exception(String.Format("CreateCCPByEDIXMLFile: {0}", ex.Message), ex)
        End Try
    End Function

    ''' <summary>
    ''' EDICPXMLPath is parsed with XDocument.Parse, so it must contain the XML text itself, not a
    ''' path to a file.
    ''' </summary>
    Public Function InsertCCartaPorteByEDI(EDICPXMLPath As String, operacion_info As CLS_OperacionInfo) As CLS_EDICartaPorte_Info
        Try
            Dim EDICPXML As XDocument = XDocument.Parse(EDICPXMLPath, LoadOptions.PreserveWhitespace)
            Return InsertCCartaPorteByEDI(EDICPXML, operacion_info)
        Catch ex As Exception
            Throw New Exception(String.Format("InsertCCartaPorteByEDI: {0}", ex.Message), ex)
        End Try
    End Function

    ''' <summary>
    ''' Full import of one document. The single cleaned copy feeds both CreateCCPByEDIXMLFile and
    ''' SetDataEntityEDICartaPorte, so the stored EDI text and the complement come from the same
    ''' XML. The DAL saves both and returns the complement id, which is written back onto the EDI
    ''' entity; a Nothing complement is not saved and gives id 0.
    ''' </summary>
    Public Function InsertCCartaPorteByEDI(EDICPXML As XDocument, operacion_info As CLS_OperacionInfo) As CLS_EDICartaPorte_Info
        Try
            ' Cleaning happens once here; the helpers below receive the cleaned document and do
            ' not clean it again.
            Dim xmlToClient As XDocument = applyXMLFormat(EDICPXML)

            'Create DataSetCartaPorte
            Dim CCP As CLS_ComplementoCartaPorte_Info = CreateCCPByEDIXMLFile(xmlToClient)

            'Crear DatosEDI
            Dim EntityEDI As CLS_EDICartaPorte_Info = SetDataEntityEDICartaPorte(xmlToClient)
            'Save CP and EDI
            Dim Cartaporteid As Integer = SaveComplementoCartaPorte(CCP, EntityEDI, operacion_info)
            EntityEDI.CartaPorteId = Cartaporteid
            Return EntityEDI
        Catch ex As Exception
            Throw New Exception(String.Format("InsertCCartaPorteByEDI: {0}", ex.Message), ex)
        End Try
    End Function

    ''' <summary>
    ''' Returns a cleaned copy of the document. For each distinct attribute name, each matching
    ''' attribute is removed when its value is empty; otherwise it is trimmed and stripped of the
    ''' characters in the regex class: $ ? ' * { } + | @ # ¡ ¿ ! ¨ ´ and the double quote. The input
    ''' document is only read, to count attributes per name; every change is made on nuevoXML.
    ''' </summary>
    Public Function applyXMLFormat(xdoc As XDocument) As XDocument
        Try
            ' The copy is made by writing the document to text and reparsing it with default
            ' options, so the PreserveWhitespace option the caller used does not carry over.
            Dim nuevoXML As XDocument = XDocument.Parse(xdoc.ToString())

            ' The lookups below convert the local name into an XName with no namespace. Only
            ' attributes in no namespace are therefore matched; namespaced ones count 0 and are
            ' left as they are.
            Dim listAtributos = xdoc.Descendants().Attributes.Select(Function(t) (t.Name)).Distinct

            For Each atrName As XName In listAtributos

                Dim atr = xdoc.Descendants().Attributes(atrName.LocalName).ToArray
                ' A single occurrence is removed if empty, otherwise trimmed and stripped. The
                ' Count > 1 block below then does nothing for this name.
                If atr.Count = 1 AndAlso String.IsNullOrEmpty(nuevoXML.Descendants().Attributes(atrName.LocalName).ElementAtOrDefault(0).Value) Then
                    nuevoXML.Descendants().Attributes(atrName.LocalName).ElementAtOrDefault(0).Remove()
                ElseIf atr.Count = 1 AndAlso String.IsNullOrEmpty(nuevoXML.Descendants().Attributes(atrName.LocalName).ElementAtOrDefault(0).Value) = False Then
                    Dim atrValue = nuevoXML.Descendants().Attributes(atrName.LocalName).ElementAtOrDefault(0).Value.Trim()

                    atrValue = Regex.Replace(atrValue, "[$?'*{}+|@#¡¿!?¨´""]", "", RegexOptions.None)

                    nuevoXML.Descendants().Attributes(atrName.LocalName).ElementAtOrDefault(0).SetValue(atrValue)
                End If

                ' With several attributes of one name, each removal shifts the later ones down by
                ' one position in the freshly evaluated query. iter counts removals so that I -
                ' iter always points at the next unvisited attribute. For values "", "a", "": at
                ' I=1 index 0 is removed (iter becomes 2), at I=2 index 0 is "a" and is cleaned,
                ' and at I=3 index 1 is the second "" and is removed.
                If atr.Count > 1 Then
                    Dim iter = 1
                    For I = 1 To atr.Count
                        If String.IsNullOrEmpty(nuevoXML.Descendants().Attributes(atrName.LocalName).ElementAtOrDefault(I - iter).Value) Then
                            nuevoXML.Descendants().Attributes(atrName.LocalName).ElementAtOrDefault(I - iter).Remove()
                            iter = iter + 1
                        ElseIf String.IsNullOrEmpty(nuevoXML.Descendants().Attributes(atrName.LocalName).ElementAtOrDefault(I - iter).Value) = False Then
                            'Limpiar atributos caracteres extraños
                            Dim atrValue = nuevoXML.Descendants().Attributes(atrName.LocalName).ElementAtOrDefault(I - iter).Value.Trim()
                            ' Same cleanup as the single-occurrence case, applied at the adjusted
                            ' index.
                            atrValue = Regex.Replace(atrValue, "[$?'*{}+|@#¡¿!?¨´""]", "", RegexOptions.None)
                            nuevoXML.Descendants().Attributes(atrName.LocalName).ElementAtOrDefault(I - iter).SetValue(atrValue)
                        End If
                    Next
                End If

            Next
            Return nuevoXML
        Catch ex As Exception
            Throw New Exception(String.Format("applyXMLFormat: {0}", ex.Message), ex)
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds a CLS_ComplementoCartaPorte_Info from the deserialized EDICartaPorte: totals and
    ''' transport type first, then goods with their transported quantities, then stops, figures and
    ''' vehicles. It returns Nothing when deserialization gives Nothing, when the first segment has
    ''' a vehicle unit but the route has no stops, or when any goods item has no MercanciaUbicacion.
    ''' Stop IDs, sequences and figure tags are read with the conventions the export writes.
    ''' </summary>
    Public Function CreateCCPByEDIXMLFile(EDICPXML As XDocument) As CLS_ComplementoCartaPorte_Info
        Try
            Dim EDICP As EDICartaPorte = FuncionesEDICP.Deserialize(EDICPXML)

            Dim ccp As New CLS_ComplementoCartaPorte_Info()
            ' Used only to look up the hazardous-material status of goods whose flag is absent in
            ' the XML.
            Dim OperBALDal As New CLS_OperacionCartaPorte_DAL()

            Dim ListMsjError As New List(Of String)
            If EDICP IsNot Nothing Then

                ' Totals, transport type and goods are rebuilt only when the route has goods.
                ' Stops, figures and vehicles below are rebuilt either way.
                If EDICP.Ruta.Mercancias IsNot Nothing Then
                    'Crear Datos Ruta
                    Dim PesoBruto As Double = 0
                    Dim PesoNeto As Double = 0
                    Dim PaisDestinoOrigen As String = Nothing
                    Dim CantidadTransportas As List(Of CLS_CartaPorteMercancia_Info.CLS_CantidadTransporta_Info)
                    Dim CantidadTransporta As CLS_CartaPorteMercancia_Info.CLS_CantidadTransporta_Info
                    Dim CartaPorteMercancias As List(Of CLS_CartaPorteMercancia_Info)
                    Dim CartaPorteMercancia As CLS_CartaPorteMercancia_Info
                    Dim DetalleMercancia As New CLS_CartaPorteMercancia_Info.CLS_DetalleMercancia_Info
                    Dim CartaPorteMercPedimento As List(Of CLS_CartaPortePedimento_Info.CLS_Pedimento_Info)
                    Dim PaisDestino As String
                    Dim PaisOrigen As String
                    ' A S_TranspInternac of 0 marks the document as international here, and only
                    ' then is PaisOrigenDestino set. It takes the destination country's text when
                    ' that one is specified, otherwise the origin's, otherwise an empty string.
                    If EDICP.S_TranspInternac = 0 Then
                        PaisDestino = If(EDICP.S_PaisDestinoSpecified, EDICP.S_PaisDestino.ToString(), "")
                        PaisOrigen = If(EDICP.S_PaisOrigenSpecified, EDICP.S_PaisOrigen.ToString(), "")
                        PaisDestinoOrigen = If(String.IsNullOrEmpty(PaisDestino) = False, PaisDestino, If(String.IsNullOrEmpty(PaisOrigen) = False, PaisOrigen, ""))
                    End If
                    ' The gross total sums S_PesoEnKg and the net total sums S_PesoNeto over all
                    ' goods; for example, items of 120.5 and 80 kg give PesoBrutoTotal 200.5.
                    For Each MercanciaRuta In EDICP.Ruta.Mercancias
                        PesoBruto = PesoBruto + MercanciaRuta.S_PesoEnKg
                        PesoNeto = PesoNeto + MercanciaRuta.S_PesoNeto
                    Next
                    ' The header totals are set only when segment 0 has at least one vehicle unit.
                    ' Without one, ccp keeps its defaults for these fields, including
                    ' TipoTransporte, which also decides below whether maritime goods detail is
                    ' read.
                    If (EDICP.Ruta.TramoUnidadVehiculo IsNot Nothing AndAlso EDICP.Ruta.TramoUnidadVehiculo.Length > 0 AndAlso EDICP.Ruta.TramoUnidadVehiculo(0)?.UnidadesVehiculos IsNot Nothing AndAlso EDICP.Ruta.TramoUnidadVehiculo(0)?.UnidadesVehiculos.Length > 0) Then
                        If EDICP.Ruta.UbicacionParada Is Nothing Then Return Nothing

                        ' Total distance sums KMDelTramo over stops whose ID contains "DE".
                        ' Origins are excluded, in line with the export, which strips their
                        ' KMDelTramo.
                        Dim TotalDistanciaRecorrida = EDICP.Ruta.UbicacionParada.Where(Function(t) t.S_IDUbicacion.Contains("DE")).ToList().Sum(Function(e) e?.KMDelTramo).Value
                        Dim NumTotalMercancias As Decimal = EDICP.Ruta.Mercancias?.Count
                        ' Unit Tipo 0 maps to transport type 1 and Tipo 1 to type 2; any other
                        ' value gives 0. FiguraCveTransporte is "0" followed by that number, for
                        ' example "01" for Tipo 0.
                        Dim TipoTransporte As eTipoTransporte = CType(If(EDICP.Ruta.TramoUnidadVehiculo(0).UnidadesVehiculos(0).Tipo = 0, 1, If(EDICP.Ruta.TramoUnidadVehiculo(0).UnidadesVehiculos(0).Tipo = 1, 2, 0)), eTipoTransporte)
                        With ccp
                            .FiguraCveTransporte = "0" & CInt(TipoTransporte)
                            .PesoBrutoTotal = CDec(PesoBruto)

                            .PesoNetoTotal = CDec(PesoNeto)
                            .TotalDistanciaRecorrida = If(TotalDistanciaRecorrida > 0, TotalDistanciaRecorrida, Decimal.Zero)
                            .UnidadPeso = "KGM"
                            .PaisOrigenDestino = PaisDestinoOrigen
                            .TipoTransporte = TipoTransporte
                            .Version = "2.0"
                            .NumTotalMercancias = NumTotalMercancias
                            If EDICP.S_TranspInternac = 0 Then
                                .TransporteInternacional = True
                                ' EntradaSalidaMercancia starts at -1 and is overwritten by
                                ' ENTRADA and then by SALIDA according to the Specified flags. If
                                ' both are set, SALIDA wins; if neither is set, -1 remains. The
                                ' route is S_ViaEntrada when non-empty, otherwise S_ViaSalida.
                                .EntradaSalidaMercancia = -1

                                If EDICP.S_EntradaMercSpecified Then
                                    .EntradaSalidaMercancia = eEntradaSalidaMercancia.ENTRADA
                                End If
                                If EDICP.S_SalidaMercSpecified Then
                                    .EntradaSalidaMercancia = eEntradaSalidaMercancia.SALIDA

                                End If
                                .ViaEntradaSalida = If(String.IsNullOrEmpty(EDICP.S_ViaEntrada) = False, EDICP.S_ViaEntrada, EDICP.S_ViaSalida)
                            End If
                        End With
                    End If
                    ' These collections are per item and are recreated inside the loop; the values
                    ' set here only serve the first pass.
                    CantidadTransportas = New List(Of CLS_CartaPorteMercancia_Info.CLS_CantidadTransporta_Info)
                    CartaPorteMercancias = New List(Of CLS_CartaPorteMercancia_Info)
                    DetalleMercancia = New CLS_CartaPorteMercancia_Info.CLS_DetalleMercancia_Info
                    CartaPorteMercPedimento = New List(Of CLS_CartaPortePedimento_Info.CLS_Pedimento_Info)
                    For Each MercanciaXML As EDICartaPorteRutaMercancia In EDICP.Ruta.Mercancias

                        'Crear Carta Porte Pedimentos
                        Dim Pedimento As New CLS_CartaPortePedimento_Info.CLS_Pedimento_Info
                        ' A fresh pedimento list and goods entity for each item, so nothing from
                        ' the previous item is shared.
                        CartaPorteMercPedimento = New List(Of CLS_CartaPortePedimento_Info.CLS_Pedimento_Info)
                        CartaPorteMercancia = New CLS_CartaPorteMercancia_Info

                        'crear detalle de Mercancia
                        If ccp.TipoTransporte = eTipoTransporte.TRANSPORTE_MARITIMO Then
                            ' Maritime goods get a new detail object. For other transport types
                            ' every item points to the single empty detail created before the
                            ' loop.
                            DetalleMercancia = New CLS_CartaPorteMercancia_Info.CLS_DetalleMercancia_Info
                            With DetalleMercancia
                                .NumPiezas = CDec(MercanciaXML.S_NumPiezas)
                                .PesoBruto = MercanciaXML.S_PesoBruto
                                .PesoNeto = MercanciaXML.S_PesoNeto
                                .PesoTara = MercanciaXML.S_PesoTara
                                .UnidadPeso = MercanciaXML.S_UnidadPeso
                            End With
                        End If


                        'crear pedimento
                        If MercanciaXML.MercanciaUbicacion Is Nothing Then Return Nothing
                        ' Collects every pedimento number from every lot on every pickup/delivery
                        ' entry. A document produced by the export carries at most one.
                        For Each MercanciaUbicacion As EDICartaPorteRutaMercanciaMercanciaUbicacion In MercanciaXML.MercanciaUbicacion
                            If MercanciaUbicacion.SeriesLotes IsNot Nothing Then
                                For Each SerieLote As EDICartaPorteRutaMercanciaMercanciaUbicacionSeriesLotes In MercanciaUbicacion.SeriesLotes
                                    Pedimento = New CLS_CartaPortePedimento_Info.CLS_Pedimento_Info
                                    With Pedimento
                                        .Pedimento = SerieLote.S_Pedimento
                                    End With
                                    CartaPorteMercPedimento.Add(Pedimento) 'Agrega pedimentos
                                Next
                            End If
                        Next

                        'crear cantidad transportada
                        Dim CantidadTotalEntrega As Integer = 0
                        ' CantidadTotalRecoger is not used below; Cantidad comes from the pickup
                        ' total.
                        Dim CantidadTotalRecoger As Integer = 0
                        If MercanciaXML.MercanciaUbicacion IsNot Nothing Then
                            Dim TotEntregar As Integer = 0
                            Dim TotRecoger As Integer = 0
                            ' The pickup entry is the first one with CantidadARecoger > 0, and its
                            ' stop supplies IDOrigen for every delivery of this item. An item
                            ' without such an entry fails on the stop lookup.
                            Dim MercanciaUbicacion = Array.Find(MercanciaXML.MercanciaUbicacion, Function(x) x.CantidadARecoger > 0)
                            Dim DetaRecoge = Array.Find(EDICP.Ruta.UbicacionParada, Function(x) x.Secuencia = MercanciaUbicacion.Secuencia)

                            ' Totals are kept in Integer variables, so each decimal amount is
                            ' rounded when it is added. Every delivery entry with a positive
                            ' amount yields a CantidadTransporta whose IDs are the stops'
                            ' S_IDUbicacion with "DE" or "OR" removed, for example DE123456
                            ' becomes 123456.
                            For Each UbicMercancia In MercanciaXML.MercanciaUbicacion
                                TotEntregar = TotEntregar + UbicMercancia.CantiadAEntregar
                                TotRecoger = TotRecoger + UbicMercancia.CantidadARecoger
                                If UbicMercancia.CantiadAEntregarSpecified AndAlso UbicMercancia.CantiadAEntregar > 0 Then
                                    Dim DetaEntrega = Array.Find(EDICP.Ruta.UbicacionParada, Function(x) x.Secuencia = UbicMercancia.Secuencia)

                                    CantidadTransporta = New CLS_CartaPorteMercancia_Info.CLS_CantidadTransporta_Info()
                                    With CantidadTransporta
                                        .CantidadTransporta = UbicMercancia.CantiadAEntregar
                                        .CveTransporte = ""
                                        .IDDestino = DetaEntrega.S_IDUbicacion.Replace("DE", "")
                                        .IDOrigen = DetaRecoge.S_IDUbicacion.Replace("OR", "")
                                    End With
                                    CantidadTransportas.Add(CantidadTransporta)
                                End If
                            Next
                            ' Delivered and picked-up totals must be equal or the import fails. A
                            ' pickup of 100 with deliveries of 40 and 60 passes and sets Cantidad
                            ' to 100; deliveries of 40 and 50 throw.
                            If Not TotEntregar = TotRecoger Then Throw New Exception("Total de mercancias es menor a la cantidad a entregar.")

                            CantidadTotalEntrega = TotRecoger


                        End If

                        With CartaPorteMercancia
                            .BienesTransportados = MercanciaXML.S_BienesTransp
                            .Cantidad = CantidadTotalEntrega
                            .CantidadesTransportadas = CantidadTransportas
                            .ClaveSTCC = MercanciaXML.S_ClaveSTCC
                            .Clave = MercanciaXML.CodigoEAN
                            .ClaveUnidad = MercanciaXML.S_ClaveUnidad
                            ' When the flag is present, a value of 0 means hazardous. When it is
                            ' absent, the catalog status for BienesTransportados decides, and any
                            ' status other than SI counts as not hazardous.
                            If MercanciaXML.S_MaterialPeligrosoSpecified Then
                                .MaterialPeligroso = MercanciaXML.S_MaterialPeligroso = 0
                            Else
                                Select Case OperBALDal.GetEstatusMaterialPeligroso(MercanciaXML.S_BienesTransp)
                                    Case eEstatusPeligroso.NO
                                        .MaterialPeligroso = False
                                    Case eEstatusPeligroso.SI
                                        .MaterialPeligroso = True
                                    Case Else
                                        .MaterialPeligroso = False
                                End Select
                            End If
                            .CveMaterialPeligroso = MercanciaXML.S_CveMaterialPeligroso
                            .Descripcion = MercanciaXML.S_Descripcion
                            .DescripcionEmbalaje = MercanciaXML.S_DescripEmbalaje
                            .Embalaje = MercanciaXML.S_Embalaje
                            .FraccionArancelaria = MercanciaXML.S_FraccionArancelaria
                            .PesoEnKg = MercanciaXML.S_PesoEnKg
                            .Unidad = MercanciaXML.S_Unidad
                            .UUIDComercioExterior = MercanciaXML.S_UUIDComercioExt
                            .ValorMercancia = MercanciaXML.S_ValorMercancia
                            .DetalleMercancia = DetalleMercancia
                            .Pedimentos = CartaPorteMercPedimento
                            ' Moneda is set only when the XML marks it present; otherwise the
                            ' entity keeps its default.
                            If MercanciaXML.S_MonedaSpecified Then
                                .Moneda = MercanciaXML.S_Moneda.ToString()
                            End If
                        End With

                        ' A new list is started for the next item, because the finished one now
                        ' belongs to this item's CantidadesTransportadas.
                        CantidadTransportas = New List(Of CLS_CartaPorteMercancia_Info.CLS_CantidadTransporta_Info)
                        CartaPorteMercancias.Add(CartaPorteMercancia)

                    Next
                    ccp.Mercancias = CartaPorteMercancias
                End If

                Dim cartaporteubicaciones As List(Of CLS_CartaPorteUbicacion_Info)
                Dim cartaporteubicacion As CLS_CartaPorteUbicacion_Info
                cartaporteubicaciones = New List(Of CLS_CartaPorteUbicacion_Info)
                ' Without stops, ccp.Ubicaciones is left unset rather than set to an empty list.
                If EDICP.Ruta.UbicacionParada IsNot Nothing Then
                    For Each ubicacionesEDI In EDICP.Ruta.UbicacionParada
                        cartaporteubicacion = New CLS_CartaPorteUbicacion_Info()

                        ' The stop type comes from the prefix: an ID containing "DE" is a
                        ' destination, else one containing "OR" is an origin, else the type is 0.
                        Dim tipoubicacion As eTipoUbicacion = If(ubicacionesEDI.S_IDUbicacion.Contains("DE"), eTipoUbicacion.DESTINO, If(ubicacionesEDI.S_IDUbicacion.Contains("OR"), eTipoUbicacion.ORIGEN, 0))

                        Dim Domic As Domicilio = Nothing
                        'Validar si la ubicación existe
                        Dim IDub = If(Not String.IsNullOrEmpty(ubicacionesEDI.S_IDUbicacion) And ubicacionesEDI.S_IDUbicacion.Length = 8, ubicacionesEDI.S_IDUbicacion.Remove(0, 2), "")
                        ' Fills the stop from the location catalog when its RFC is blank, before
                        ' names and address are copied below.
                        AutocompleteUbicacion(ubicacionesEDI, IDub)
                        If ubicacionesEDI.DatoContacto IsNot Nothing Then Domic = ubicacionesEDI.DatoContacto
                        With cartaporteubicacion
                            .IDUbicacion = IDub
                            .DistanciaRecorrida = ubicacionesEDI.KMDelTramo
                            ' The country is stored as the Cat_Pais member name. Contact, e-mail
                            ' and phone are passed but dropped, because DatosDomicilio in entity
                            ' mode ignores them.
                            .Domicilio = If(Domic IsNot Nothing, DatosDomicilio(Domic.Contacto, Domic.ECorreo, Domic.S_Calle, Domic.S_CodigoPostal, Domic.S_Colonia, Domic.S_Estado, Domic.S_Localidad, Domic.S_Municipio, Domic.S_NumeroExterior, Domic.S_NumeroInterior, [Enum].GetName(GetType(Cat_Pais), ubicacionesEDI.DatoContacto.S_Pais).ToString(), Domic.S_Referencia, Domic.Telefono, False), Nothing)
                            ' A departure time equal to DateTime.MinValue is taken as unset, and
                            ' the arrival time is used instead.
                            .FechaHora = If(ubicacionesEDI.S_FechaHoraSalida.Equals(DateTime.MinValue) = True, ubicacionesEDI.S_FechaHoraLlegada, ubicacionesEDI.S_FechaHoraSalida)
                            .Intermedio = False
                            ' NavegacionTrafico is converted to an integer when its text is
                            ' non-empty, otherwise 0.
                            .NavegacionTrafico = If(Not String.IsNullOrEmpty(CStr(ubicacionesEDI.S_NavegacionTrafico)), CInt(ubicacionesEDI.S_NavegacionTrafico), 0)
                            .Nombre = ubicacionesEDI.S_NombreDestinatario
                            .NombreEstacion = ubicacionesEDI.S_NombreEstacion
                            .NumEstacion = ubicacionesEDI.S_NumEstacion
                            .RFC = ubicacionesEDI.S_RFCDestinatario
                            .TipoEstacion = ubicacionesEDI.S_TipoEstacion
                            .TipoUbicacion = tipoubicacion
                            .Extranjero = False
                            ' The stop counts as foreign only when its RFC equals this literal.
                            ' Its tax registration is then copied, and the residence, turned into
                            ' a Cat_Pais member name, is kept only when both registration and
                            ' residence are non-blank.
                            If ubicacionesEDI.S_RFCDestinatario.Equals("XEXX010101000") Then
                                .NumRegIdTrib = ubicacionesEDI.S_NumRegIdTrib
                                .ResidenciaFiscal = If(String.IsNullOrWhiteSpace(ubicacionesEDI.S_NumRegIdTrib) OrElse String.IsNullOrWhiteSpace(ubicacionesEDI.S_ResidenciaFiscal), Nothing, [Enum].GetName(GetType(Cat_Pais), ubicacionesEDI.S_ResidenciaFiscal))
                                .Extranjero = True
                            End If

                        End With
                        cartaporteubicaciones.Add(cartaporteubicacion)
                    Next
                    ccp.Ubicaciones = cartaporteubicaciones
                End If
                ' Figures and vehicles are rebuilt from the same segment array; each helper
                ' returns Nothing when that array is Nothing.
                ccp.FiguraTransporte = SetFigurasTransporteCCP(EDICP.Ruta.TramoUnidadVehiculo)

                ccp.Transporte = SetMediosTransporte(EDICP.Ruta.TramoUnidadVehiculo)

                Return ccp
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("CreateCCPByEDIXMLFile: {0}", ex.Message), ex)
        End Try
    End Function
    ''' <summary>
    ''' Changes the EDI stop in place. When S_RFCDestinatario is blank, the location is loaded from
    ''' the catalog by IdUbicacion, and its ID, name, address, station data and RFC replace the XML
    ''' values; a stop with an RFC is left untouched. The catalog result is used without a null
    ''' check, so an unknown id fails the import with this method's name in the message.
    ''' </summary>
    Private Sub AutocompleteUbicacion(Ubicacion As EDICartaPorteRutaUbicacionParada, IdUbicacion As String)
        Try
            'Validar si la ubicación existe
            If String.IsNullOrWhiteSpace(Ubicacion.S_RFCDestinatario) Then
                Dim ubicBAL As New CLS_eUbicacion_BAL()
                Dim ubic_info As CLS_eUbicacion_Info = ubicBAL.GetEntityObject(IdUbicacion)
                With Ubicacion
                    .S_IDUbicacion = ubic_info.IDUbicacion
                    .S_NombreDestinatario = ubic_info.Nombre
                    .DatoContacto = New Domicilio()
                    With .DatoContacto
                        .S_Calle = ubic_info.Domicilio.Calle
                        .S_CodigoPostal = ubic_info.Domicilio.CodigoPostal
                        .S_Colonia = ubic_info.Domicilio.Colonia
                        .S_Estado = ubic_info.Domicilio.Estado
                        .S_Localidad = ubic_info.Domicilio.Localidad
                        .S_Municipio = ubic_info.Domicilio.Municipio
                        .S_NumeroExterior = ubic_info.Domicilio.NumeroExterior
                        .S_NumeroInterior = ubic_info.Domicilio.NumeroInterior
                        ' The catalog stores the country as a name, parsed case-insensitively into
                        ' Cat_Pais; an unknown name throws.
                        .S_Pais = CInt([Enum].Parse(GetType(Cat_Pais), ubic_info.Domicilio.Pais, True))
                        .S_Referencia = ubic_info.Domicilio.Referencia
                    End With

                    .S_NavegacionTrafico = ubic_info.NavegacionTrafico
                    .S_NombreEstacion = ubic_info.NombreEstacion
                    .S_NumEstacion = ubic_info.NumEstacion
                    .S_RFCDestinatario = ubic_info.RFC
                    .S_TipoEstacion = ubic_info.TipoEstacion
                    ' Tax registration and residence are copied only for foreign catalog
                    ' locations. The residence is kept only when both values are non-blank.
                    If ubic_info.Extranjero Then
                        .S_NumRegIdTrib = ubic_info.NumRegIdTrib
                        .S_ResidenciaFiscal = If(String.IsNullOrWhiteSpace(ubic_info.NumRegIdTrib) OrElse String.IsNullOrWhiteSpace(ubic_info.ResidenciaFiscal), Nothing, [Enum].GetName(GetType(Cat_Pais), ubic_info.ResidenciaFiscal))
                    End If

                End With
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("AutocompleteUbicacion: {0}", ex.Message), ex)
        End Try
    End Sub
    ''' <summary>
    ''' Loads the XML from a file and passes it to the overload below, which does the mapping.
    ''' </summary>
    Private Function SetDataEntityEDICartaPorte(FileName As String) As CLS_EDICartaPorte_Info
        Dim EDICPXML As XDocument = XDocument.Load(FileName)

        Return SetDataEntityEDICartaPorte(EDICPXML)
    End Function
    ''' <summary>
    ''' Maps the header fields of the deserialized document into CLS_EDICartaPorte_Info and keeps
    ''' the full XML text in EDICPXML. Residence and country values are kept as text only when their
    ''' Specified flags are set, otherwise as empty strings. S_TranspInternacional becomes True for
    ''' the value 0, the same rule CreateCCPByEDIXMLFile uses. A document that does not deserialize
    ''' yields Nothing.
    ''' </summary>
    Private Function SetDataEntityEDICartaPorte(EDICPXML As XDocument) As CLS_EDICartaPorte_Info
        Dim EntityEDICP As New CLS_EDICartaPorte_Info()
        Try
            Dim EDICP As EDICartaPorte = FuncionesEDICP.Deserialize(EDICPXML)
            If EDICP IsNot Nothing Then
                ' XDocument.ToString() leaves out any XML declaration and writes the text
                ' indented, so the stored EDICPXML can differ in layout from the imported file.
                Dim EDICPXMLStr = EDICPXML.ToString()

                With EntityEDICP
                    .Version = CStr(EDICP.Version)
                    .IdentificadorUUID = EDICP.IdentificadorUUID
                    .S_DescripcionGuiaIdentificacion = EDICP.S_DescripGuiaIdentificacion
                    .S_PesoGuiaIdentificacion = EDICP.S_PesoGuiaIdentificacion
                    .Instruccion = EDICP.Instruccion
                    .S_RFCRemitente = EDICP.S_RFCRemitente
                    .RFCContratante = EDICP.RFCContratante
                    .RFCPagador = EDICP.RFCPagador
                    .IDRemitente = EDICP.IDRemitente
                    .IDContratante = EDICP.IDContratante
                    .IDPagador = EDICP.IDPagador
                    .SecuenciaEntradaOSalidaDelPais = EDICP.SecuenciaEntradaOSalidaDelPais
                    .S_NombreRemitente = EDICP.S_NombreRemitente
                    .S_NumRegIdTrib = EDICP.S_NumRegIdTrib
                    .S_ResidenciaFiscal = If(EDICP.S_ResidenciaFiscalSpecified, EDICP.S_ResidenciaFiscal.ToString(), "")
                    .S_TranspInternacional = (EDICP.S_TranspInternac = 0)
                    .S_EntradaMercancia = EDICP.S_EntradaMerc
                    .S_SalidaMercancia = EDICP.S_SalidaMerc
                    .S_ViaEntrada = EDICP.S_ViaEntrada
                    .S_ViaSalida = EDICP.S_ViaSalida
                    .S_PaisOrigen = If(EDICP.S_PaisOrigenSpecified, EDICP.S_PaisOrigen.ToString(), "")
                    .S_PaisDestino = If(EDICP.S_PaisDestinoSpecified, EDICP.S_PaisDestino.ToString(), "")
                    .EDICPXML = EDICPXMLStr
                End With

                Return EntityEDICP
            Else
                EntityEDICP = Nothing
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("SetDataEntityEDICartaPorte: {0}", ex.Message), ex)
        End Try
        Return EntityEDICP

    End Function
    ''' <summary>
    ''' Rebuilds the four figure lists from every TipoFigura of every unit in every segment,
    ''' dispatching on S_TipoFigura 1 to 4 as written by SetFigurasTransporteEDI; any other tag is
    ''' ignored. The lists are created empty first, so a kind with no figures yields an empty list,
    ''' not Nothing. A Nothing segment array returns Nothing.
    ''' </summary>
    Private Function SetFigurasTransporteCCP(EDICPTramoUnidadVehic() As EDICartaPorteRutaTramoUnidadVehiculo) As CLS_ComplementoCartaPorte_Info.CLS_FiguraTransporte_Info
        Try
            Dim Figuras As New CLS_ComplementoCartaPorte_Info.CLS_FiguraTransporte_Info
            Figuras.Operadores = New List(Of CLS_CartaPorteOperador_Info)
            Figuras.Propietarios = New List(Of CLS_CartaPortePropietario_Info)
            Figuras.Arrendatarios = New List(Of CLS_CartaPorteArrendatario_Info)
            Figuras.Notificados = New List(Of CLS_CartaPorteNotificado_Info)
            If EDICPTramoUnidadVehic Is Nothing Then Return Nothing

            ' A single ParteTransporte with Id 1 is taken from unit 0 of segment 0, from federal
            ' data first and maritime data second. The same list instance is assigned to every
            ' owner and lessee below.
            Dim ListParteTrasp As New List(Of CLS_TipoFigura_Info.CLS_ParteTransporte_Info)
            Dim ParteTransporte As New CLS_TipoFigura_Info.CLS_ParteTransporte_Info
            If EDICPTramoUnidadVehic(0)?.UnidadesVehiculos(0)?.AutotransporteFederal IsNot Nothing AndAlso EDICPTramoUnidadVehic(0)?.UnidadesVehiculos(0)?.AutotransporteFederal?.S_ParteTransporte IsNot Nothing Then
                ParteTransporte.Id = 1
                ParteTransporte.ParteTransporte = EDICPTramoUnidadVehic(0)?.UnidadesVehiculos(0)?.AutotransporteFederal?.S_ParteTransporte
                ListParteTrasp.Add(ParteTransporte)
            ElseIf EDICPTramoUnidadVehic(0)?.UnidadesVehiculos(0)?.TransporteMaritimo IsNot Nothing AndAlso EDICPTramoUnidadVehic(0)?.UnidadesVehiculos(0)?.TransporteMaritimo?.S_ParteTransporte IsNot Nothing Then
                ParteTransporte.Id = 1
                ParteTransporte.ParteTransporte = EDICPTramoUnidadVehic(0)?.UnidadesVehiculos(0)?.TransporteMaritimo?.S_ParteTransporte
                ListParteTrasp.Add(ParteTransporte)
            End If
            For Each TramoUnidadVehiculo In EDICPTramoUnidadVehic
                For Each UnidadesVehiculo In TramoUnidadVehiculo.UnidadesVehiculos
                    For Each TipoFigura In UnidadesVehiculo.TipoFigura
                        Dim PaisFigura As String
                        ' This Extranjero string is the residence text, empty unless the residence
                        ' flag is set. It becomes ResidenciaFiscal, while the Boolean Extranjero
                        ' property is taken from the flag itself.
                        Dim Extranjero As String = ""

                        If TipoFigura.S_ResidenciaFiscalFiguraSpecified = True Then
                            Extranjero = TipoFigura.S_ResidenciaFiscalFigura.ToString
                        End If


                        ' S_TipoFigura is text. It is converted with CDbl for the operator test
                        ' and compared against integers in the Select Case, so a non-numeric tag
                        ' throws.
                        If CDbl(TipoFigura.S_TipoFigura) = 1 Then 'Operador
                            Dim Operador As New CLS_CartaPorteOperador_Info()
                            With Operador
                                ' The address is copied only when the freshly created entity
                                ' reports DomicilioEspecificado, so that property's default
                                ' decides whether imported addresses are kept.
                                If .DomicilioEspecificado Then
                                    If TipoFigura.DatoContacto Is Nothing = False Then

                                        PaisFigura = TipoFigura.DatoContacto.S_Pais.ToString()
                                        .Domicilio = If(TipoFigura.DatoContacto IsNot Nothing, DatosDomicilio(TipoFigura.DatoContacto.Contacto, TipoFigura.DatoContacto.ECorreo, TipoFigura.DatoContacto.S_Calle, TipoFigura.DatoContacto.S_CodigoPostal, TipoFigura.DatoContacto.S_Colonia, TipoFigura.DatoContacto.S_Estado, TipoFigura.DatoContacto.S_Localidad, TipoFigura.DatoContacto.S_Municipio, TipoFigura.DatoContacto.S_NumeroExterior, TipoFigura.DatoContacto.S_NumeroInterior, PaisFigura, TipoFigura.DatoContacto.S_Referencia, TipoFigura.DatoContacto.Telefono, False), Nothing)
                                    End If
                                End If

                                .Extranjero = TipoFigura.S_ResidenciaFiscalFiguraSpecified

                                .Nombre = TipoFigura.S_NombreFigura

                                ' Operators are the only figures whose licence number is read
                                ' back.
                                .NumLicencia = TipoFigura.S_NumLicencia
                                .NumRegIdTrib = TipoFigura.S_NumRegIdTribFigura
                                .ResidenciaFiscal = Extranjero
                                .RFC = TipoFigura.S_RFCFigura

                            End With

                            Figuras.Operadores.Add(Operador)
                        ElseIf CDbl(TipoFigura.S_TipoFigura) <> 1 Then
                            Select Case TipoFigura.S_TipoFigura
                                Case 2 'Propietario
                                    Dim Propietario As New CLS_CartaPortePropietario_Info()
                                    With Propietario
                                        If .DomicilioEspecificado Then
                                            If TipoFigura.DatoContacto Is Nothing = False Then
                                                PaisFigura = TipoFigura.DatoContacto.S_Pais.ToString()
                                                .Domicilio = If(TipoFigura.DatoContacto IsNot Nothing, DatosDomicilio(TipoFigura.DatoContacto.Contacto, TipoFigura.DatoContacto.ECorreo, TipoFigura.DatoContacto.S_Calle, TipoFigura.DatoContacto.S_CodigoPostal, TipoFigura.DatoContacto.S_Colonia, TipoFigura.DatoContacto.S_Estado, TipoFigura.DatoContacto.S_Localidad, TipoFigura.DatoContacto.S_Municipio, TipoFigura.DatoContacto.S_NumeroExterior, TipoFigura.DatoContacto.S_NumeroInterior, PaisFigura, TipoFigura.DatoContacto.S_Referencia, TipoFigura.DatoContacto.Telefono, False), Nothing)

                                            End If
                                        End If

                                        .Extranjero = TipoFigura.S_ResidenciaFiscalFiguraSpecified

                                        .Nombre = TipoFigura.S_NombreFigura

                                        .NumRegIdTrib = TipoFigura.S_NumRegIdTribFigura
                                        .ResidenciaFiscal = Extranjero
                                        .RFC = TipoFigura.S_RFCFigura
                                        ' Owners and lessees share the one ParteTransporte list
                                        ' built above; notified parties get none.
                                        .PartesTransporte = ListParteTrasp

                                    End With
                                    Figuras.Propietarios.Add(Propietario)
                                Case 3 'Arrendatario
                                    Dim Arrendatario As New CLS_CartaPorteArrendatario_Info()
                                    With Arrendatario
                                        If .DomicilioEspecificado Then
                                            If TipoFigura.DatoContacto Is Nothing = False Then
                                                PaisFigura = TipoFigura.DatoContacto.S_Pais.ToString()
                                                .Domicilio = If(TipoFigura.DatoContacto IsNot Nothing, DatosDomicilio(TipoFigura.DatoContacto.Contacto, TipoFigura.DatoContacto.ECorreo, TipoFigura.DatoContacto.S_Calle, TipoFigura.DatoContacto.S_CodigoPostal, TipoFigura.DatoContacto.S_Colonia, TipoFigura.DatoContacto.S_Estado, TipoFigura.DatoContacto.S_Localidad, TipoFigura.DatoContacto.S_Municipio, TipoFigura.DatoContacto.S_NumeroExterior, TipoFigura.DatoContacto.S_NumeroInterior, PaisFigura, TipoFigura.DatoContacto.S_Referencia, TipoFigura.DatoContacto.Telefono, False), Nothing)
                                            End If
                                        End If

                                        .Extranjero = TipoFigura.S_ResidenciaFiscalFiguraSpecified

                                        .Nombre = TipoFigura.S_NombreFigura

                                        .NumRegIdTrib = TipoFigura.S_NumRegIdTribFigura
                                        .ResidenciaFiscal = Extranjero
                                        .RFC = TipoFigura.S_RFCFigura
                                        .PartesTransporte = ListParteTrasp
                                    End With
                                    Figuras.Arrendatarios.Add(Arrendatario)
                                Case 4 'Notificado
                                    Dim Notificado As New CartaPorteCore.EntityObjects.CLS_CartaPorteNotificado_Info()
                                    With Notificado
                                        If .DomicilioEspecificado Then
                                            If TipoFigura.DatoContacto Is Nothing = False Then
                                                PaisFigura = TipoFigura.DatoContacto.S_Pais.ToString()
                                                .Domicilio = If(TipoFigura.DatoContacto IsNot Nothing, DatosDomicilio(TipoFigura.DatoContacto.Contacto, TipoFigura.DatoContacto.ECorreo, TipoFigura.DatoContacto.S_Calle, TipoFigura.DatoContacto.S_CodigoPostal, TipoFigura.DatoContacto.S_Colonia, TipoFigura.DatoContacto.S_Estado, TipoFigura.DatoContacto.S_Localidad, TipoFigura.DatoContacto.S_Municipio, TipoFigura.DatoContacto.S_NumeroExterior, TipoFigura.DatoContacto.S_NumeroInterior, PaisFigura, TipoFigura.DatoContacto.S_Referencia, TipoFigura.DatoContacto.Telefono, False), Nothing)
                                            End If
                                        End If

                                        .Extranjero = TipoFigura.S_ResidenciaFiscalFiguraSpecified

                                        .Nombre = TipoFigura.S_NombreFigura

                                        .NumRegIdTrib = TipoFigura.S_NumRegIdTribFigura
                                        .ResidenciaFiscal = Extranjero
                                        .RFC = TipoFigura.S_RFCFigura
                                    End With
                                    Figuras.Notificados.Add(Notificado)
                            End Select
                        End If
                    Next
                Next

            Next

            Return Figuras

        Catch ex As Exception
            Throw New Exception(String.Format("SetFigurasTransporte: {0}", ex.Message), ex)
        End Try
    End Function

    ''' <summary>
    ''' Collects trailers and maritime containers from every segment into two lists, then builds
    ''' AutotransporteFederal and TransporteMaritimo entities from each unit that has such data;
    ''' with several units, the last one wins. Both lists are attached by reference, so they hold
    ''' every trailer or container found in any segment. Seguros must be present on any unit with
    ''' federal or maritime data.
    ''' </summary>
    Private Function SetMediosTransporte(EDIMediosTransporte() As EDICartaPorteRutaTramoUnidadVehiculo) As CLS_ComplementoCartaPorte_Info.CLS_TipoTransporte_Info
        Try
            Dim ListRemolques As New List(Of CLS_CartaPorteAutoTransporteFederal_Info.CLS_Remolque_Info)
            Dim Remolque As CLS_CartaPorteAutoTransporteFederal_Info.CLS_Remolque_Info
            Dim ListContenedores As New List(Of CartaPorteCore.EntityObjects.CLS_CartaPorteTransporteMaritimo_Info.CLS_Contenedor_Info)
            Dim Contenedor As CLS_CartaPorteTransporteMaritimo_Info.CLS_Contenedor_Info
            Dim TipoTransporte As New CLS_ComplementoCartaPorte_Info.CLS_TipoTransporte_Info
            If EDIMediosTransporte Is Nothing Then Return Nothing
            For Each TramoUnidadVehiculo In EDIMediosTransporte

                ' Trailers and containers are read only from segments that have a
                ' RemolquesContenedores array. A node can supply a trailer, a container or both.
                If TramoUnidadVehiculo.RemolquesContenedores IsNot Nothing Then
                    For Each RemolqueAT In TramoUnidadVehiculo.RemolquesContenedores
                        If RemolqueAT.RemolqueAutoTransporteFederal IsNot Nothing Then
                            Remolque = New CartaPorteCore.EntityObjects.CLS_CartaPorteAutoTransporteFederal_Info.CLS_Remolque_Info()
                            With Remolque
                                .Placa = RemolqueAT.RemolqueAutoTransporteFederal.S_Placa
                                .SubTipoRemolque = RemolqueAT.RemolqueAutoTransporteFederal.S_SubTipoRem
                            End With
                            ListRemolques.Add(Remolque)
                        End If

                    Next

                    For Each RemolqueCB In TramoUnidadVehiculo.RemolquesContenedores
                        If RemolqueCB.BarcazaMaritimo IsNot Nothing AndAlso RemolqueCB.BarcazaMaritimo.ContenedorMaritimo IsNot Nothing Then
                            Contenedor = New CartaPorteCore.EntityObjects.CLS_CartaPorteTransporteMaritimo_Info.CLS_Contenedor_Info
                            With Contenedor
                                .MatriculaContenedor = RemolqueCB.BarcazaMaritimo.ContenedorMaritimo.S_MatriculaContenedor
                                .TipoContenedor = RemolqueCB.BarcazaMaritimo.ContenedorMaritimo.S_TipoContenedor
                                .NumPrecinto = RemolqueCB.BarcazaMaritimo.ContenedorMaritimo.S_NumPrecinto
                            End With
                            ListContenedores.Add(Contenedor)
                        End If
                    Next
                End If

                If TramoUnidadVehiculo.UnidadesVehiculos IsNot Nothing Then
                    For Each UnidadVehiculo In TramoUnidadVehiculo.UnidadesVehiculos
                        If UnidadVehiculo.AutotransporteFederal IsNot Nothing Then
                            TipoTransporte.AutotransporteFederal = New CLS_CartaPorteAutoTransporteFederal_Info()
                            With TipoTransporte.AutotransporteFederal
                                .AnioModeloVM = UnidadVehiculo.AutotransporteFederal.S_AnioModeloVM
                                .CartaPorteId = 0
                                .ConfigVehicular = UnidadVehiculo.AutotransporteFederal.S_ConfigVehicular
                                ' NombreAseguradora and NumPolizaSeguro repeat the cargo insurer
                                ' and cargo policy.
                                .NombreAseguradora = UnidadVehiculo.Seguros.S_AseguraCarga
                                .NumPolizaSeguro = UnidadVehiculo.Seguros.S_PolizaCarga
                                .AseguraMedAmbiente = UnidadVehiculo.Seguros.S_AseguraMedAmbiente
                                .PolizaMedAmbiente = UnidadVehiculo.Seguros.S_PolizaMedAmbiente
                                .AseguraCarga = UnidadVehiculo.Seguros.S_AseguraCarga
                                .PolizaCarga = UnidadVehiculo.Seguros.S_PolizaCarga
                                .AseguraRespCivil = UnidadVehiculo.Seguros.S_AseguraRespCivil
                                .PolizaRespCivil = UnidadVehiculo.Seguros.S_PolizaRespCivil
                                .PrimaSeguro = UnidadVehiculo.Seguros.S_PrimaSeguro
                                .PermisoSCT = UnidadVehiculo.AutotransporteFederal.S_PermSCT
                                .PlacaVM = UnidadVehiculo.AutotransporteFederal.S_PlacaVM
                                .Remolques = ListRemolques

                                ' Same TPXX00 rule as the export: a blank permit number is
                                ' replaced by the fixed explanatory text, and S_PermSCT must not
                                ' be Nothing because of the Trim call.
                                If (UnidadVehiculo.AutotransporteFederal.S_PermSCT.Trim().Equals("TPXX00", StringComparison.OrdinalIgnoreCase) AndAlso String.IsNullOrWhiteSpace(UnidadVehiculo.AutotransporteFederal.S_NumPermisoSCT)) Then
                                    .NumPermisoSCT = "Permiso no contemplado en el catálogo"
                                Else
                                    .NumPermisoSCT = UnidadVehiculo.AutotransporteFederal.S_NumPermisoSCT
                                End If
                            End With
                        End If
                        If UnidadVehiculo.TransporteMaritimo IsNot Nothing Then
                            TipoTransporte.TransporteMaritimo = New CartaPorteCore.EntityObjects.CLS_CartaPorteTransporteMaritimo_Info()
                            With TipoTransporte.TransporteMaritimo
                                .AnioEmbarcacion = UnidadVehiculo.TransporteMaritimo.S_AnioEmbarcacion
                                .Calado = UnidadVehiculo.TransporteMaritimo.S_Calado
                                .Eslora = UnidadVehiculo.TransporteMaritimo.S_Eslora
                                .LineaNaviera = UnidadVehiculo.TransporteMaritimo.S_LineaNaviera
                                .Manga = UnidadVehiculo.TransporteMaritimo.S_Manga
                                .Matricula = UnidadVehiculo.TransporteMaritimo.S_Matricula
                                .NacionalidadEmbarcacion = UnidadVehiculo.TransporteMaritimo.S_NacionalidadEmbarc
                                .NombreAgenteNaviero = UnidadVehiculo.TransporteMaritimo.S_NombreAgenteNaviero
                                ' The maritime entity also takes its insurer and policy from the
                                ' cargo insurance fields.
                                .NombreAseguradora = UnidadVehiculo.Seguros.S_AseguraCarga
                                .NombreEmbarcacion = UnidadVehiculo.TransporteMaritimo.S_NombreEmbarc
                                .NumAutorizacionNaviero = UnidadVehiculo.TransporteMaritimo.S_NumAutorizacionNaviero
                                .NumConocimientoEmbarque = UnidadVehiculo.TransporteMaritimo.S_NumConocEmbarc
                                .NumeroCertificadoITC = UnidadVehiculo.TransporteMaritimo.S_NumCertITC
                                .NumeroOMI = UnidadVehiculo.TransporteMaritimo.S_NumeroOMI
                                .NumPermisoSCT = UnidadVehiculo.TransporteMaritimo.S_NumPermisoSCT
                                .NumPolizaSeguro = UnidadVehiculo.Seguros.S_PolizaCarga
                                .NumViaje = UnidadVehiculo.TransporteMaritimo.S_NumViaje
                                .PermisoSCT = UnidadVehiculo.TransporteMaritimo.S_PermSCT
                                .TipoCarga = UnidadVehiculo.TransporteMaritimo.S_TipoCarga
                                .TipoEmbarcacion = UnidadVehiculo.TransporteMaritimo.S_TipoEmbarcacion
                                .UnidadesArqueoBruto = UnidadVehiculo.TransporteMaritimo.S_UnidadesDeArqBruto
                                .Contenedores = ListContenedores
                            End With
                        End If
                    Next
                End If

            Next

            ' When no unit has federal or maritime data, the returned object has neither set.
            Return TipoTransporte


        Catch ex As Exception
            Throw New Exception(String.Format("SetMediosTransporte: {0}", ex.Message), ex)
        End Try
    End Function

#End Region
#End Region

#Region "XML EDI"
    ''' <summary>
    ''' Builds either an EDI Domicilio (IsEDI True) or a CLS_Domicilio_Info (IsEDI False) from the
    ''' same arguments and returns it as Object, so each caller assigns it to the type it expects.
    ''' Blank or whitespace parts become Nothing in both modes. In EDI mode the country name is
    ''' parsed into Cat_Pais, giving 0 when blank and throwing when unknown; in entity mode the
    ''' country stays text and contact, e-mail and phone are ignored.
    ''' </summary>
    Private Function DatosDomicilio(contacto As String, correo As String, calle As String, CP As String, colonia As String, estado As String, localidad As String, municipio As String, numExt As String, numInt As String, pais As String, referencia As String, telefono As String, IsEDI As Boolean) As Object
        Dim InstDomicilio As Object
        If IsEDI Then
            InstDomicilio = New Domicilio()
        Else
            InstDomicilio = New CartaPorteCore.EntityObjects.CLS_Domicilio_Info()
        End If
        ' The With block works on an Object, so property names are resolved at run time against
        ' whichever type was created; a misspelled name fails only when its branch runs.
        With InstDomicilio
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
                .S_Pais = CType(If(String.IsNullOrWhiteSpace(pais), 0, CInt([Enum].Parse(GetType(Cat_Pais), pais))), Cat_Pais)
                .S_Referencia = If(String.IsNullOrWhiteSpace(referencia), Nothing, referencia)
                .Telefono = If(String.IsNullOrWhiteSpace(telefono), Nothing, telefono)
            Else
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
        Return InstDomicilio
    End Function
    ''' <summary>
    ''' Passes the three ids straight to the DAL and adds this method's name to any error message.
    ''' </summary>
    Public Sub SetCartaPorteOperacionId(OperacionBookId As Integer, OperacionId As Integer, CartaPorteId As Integer)
        Try
            EDICartaPorteDAL.SetCartaPorteOperacionId(OperacionBookId, OperacionId, CartaPorteId)
        Catch ex As Exception
            Throw New Exception(String.Format("SetCartaPorteOperacionId: {0}", ex.Message), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Adds this method's name to any error; the loading itself happens in GetCartaPorteById.
    ''' </summary>
    Public Function CreateDataSetCartaPorte(CartaPorteId As Integer) As CLS_ComplementoCartaPorte_Info
        Try
            Dim EntityCCP As CLS_ComplementoCartaPorte_Info = GetCartaPorteById(CartaPorteId)

            Return EntityCCP
        Catch ex As Exception
            Throw New Exception(String.Format("CreateDataSetCartaPorte: {0}", ex.Message), ex)
        End Try
    End Function

    ''' <summary>
    ''' Reads the complement's DataSet through the DAL and passes it to OperacionBAL, which builds
    ''' the entity. Nothing is caught here, so errors surface through the caller's wrapper.
    ''' </summary>
    Public Function GetCartaPorteById(cartaPorteId As Integer) As CLS_ComplementoCartaPorte_Info

        Dim DS As DataSet = GetOperacionCartaPorteDataSet(cartaPorteId)
        Dim entityCCP As CLS_ComplementoCartaPorte_Info = OperacionBAL.GetOperacionCartaPorte(DS)

        Return entityCCP

    End Function

    Public Function GetOperacionCartaPorteDataSet(CartaPorteId As Integer) As DataSet
        Return EDICartaPorteDAL.GetComplementoCartaPorteDataSet(CartaPorteId)
    End Function
    ''' <summary>
    ''' Saves the complement together with its EDI header data in one DAL call and returns the id
    ''' the DAL reports. A Nothing complement is skipped and returns 0, which InsertCCartaPorteByEDI
    ''' then writes into CartaPorteId.
    ''' </summary>
    Public Function SaveComplementoCartaPorte(CCartaPorte As CLS_ComplementoCartaPorte_Info, EDICP As CLS_EDICartaPorte_Info, operacion_info As CLS_OperacionInfo) As Integer
        Try
            If CCartaPorte IsNot Nothing Then
                Return EDICartaPorteDAL.SaveComplementoCartaPorte(CCartaPorte, EDICP, operacion_info)
            Else
                Return 0
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("SaveComplementoCartaPorte: {0}", ex.Message), ex)
        End Try
    End Function

    ''' <summary>
    ''' An Id of 0 means a new row, and the DAL insert's result is returned. Otherwise the row is
    ''' updated, and the existing Id is returned when the DAL reports a positive result, or 0 when
    ''' it does not. A Nothing argument throws, wrapped with "Save:".
    ''' </summary>
    Public Function Save(EntityObject As CLS_EDICartaPorte_Info) As Integer
        Try
            If EntityObject IsNot Nothing Then
                With EntityObject
                    If .Id = 0 Then
                        Return EDICartaPorteDAL.Insert(EntityObject)
                    Else

                        Dim ResultId As Integer = EDICartaPorteDAL.Update(EntityObject)
                        Return If(ResultId > 0, .Id, 0)
                    End If
                End With
            Else
                Throw New Exception("No recibí el parámetro correcto para guardar los datos.")
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("Save: {0}", ex.Message), ex)
        End Try
    End Function

    ''' <summary>
    ''' The CreateProcedure_ wrappers and DeleteCartaPorte rethrow with the message only, so unlike
    ''' the other wrappers here they do not keep the inner exception.
    ''' </summary>
    Public Sub CreateProcedure_SetCartaPorteOperacionId()
        Try
            EDICartaPorteDAL.CreateProcedure_SetCartaPorteOperacionId()
        Catch ex As Exception
            Throw New Exception(String.Format("CreateProcedure_SetCartaPorteOperacionId: {0}", ex.Message))
        End Try
    End Sub
    Public Sub CreateProcedure_GetCartaPorteById()
        Try
            EDICartaPorteDAL.CreateProcedure_GetCartaPorteById()
        Catch ex As Exception
            Throw New Exception(String.Format("CreateProcedure_GetCartaPorteById: {0}", ex.Message))
        End Try
    End Sub

    Public Sub CreateProcedure_DeleteCartaPorte()
        Try
            EDICartaPorteDAL.CreateProcedure_DeleteCartaPorte()
        Catch ex As Exception
            Throw New Exception(String.Format("CreateProcedure_DeleteCartaPorte: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Deletes through the DAL; errors come back prefixed with "DeleteCartaPorte:".
    ''' </summary>
    Public Sub DeleteCartaPorte(CartaPorteId As Integer)
        Try
            EDICartaPorteDAL.DeleteCartaPorte(CartaPorteId)
        Catch ex As Exception
            Throw New Exception(String.Format("DeleteCartaPorte: {0}", ex.Message))
        End Try
    End Sub

#Region "Cargar XML "

    ''' <summary>
    ''' Creates a row for dt without adding it; the caller adds it. FileName gets the text after the
    ''' last backslash (C:\in\a.xml gives a.xml) and FilePath the full path, so dt must have both
    ''' columns. The function declares no return type, so the row is returned as Object.
    ''' </summary>
    Public Function ImportDocumentGrid(FilePath As String, dt As DataTable)

        Dim dtr = dt.NewRow
        dtr("FileName") = FilePath.Split("\").Last
        dtr("FilePath") = FilePath

        Return dtr

    End Function
    ''' <summary>
    ''' Builds a one-row summary table with dt's schema for a single file. A non-null EntityEDICP
    ''' copies the header fields, sets IsImport to "1" and moves the file to
    ''' EDICartaPorteXML\Procesados. Nothing sets IsImport to "0" with an error text and moves the
    ''' file to EDICartaPorteXML\Errores. dt must contain every column written here.
    ''' </summary>
    Public Function ImportDocument(FilePath As String, EntityEDICP As CLS_EDICartaPorte_Info, dt As DataTable) As DataTable
        Dim dtResumen = dt.Clone
        Dim dtr = dtResumen.NewRow()

        'Errores
        Dim ToReviewPath = System.Environment.CurrentDirectory & "\EDICartaPorteXML\Errores"
        ' Both folders are relative to the current directory and must already exist, since MoveXML
        ' relies on File.Move, which does not create directories.
        Dim ProcessedMessage = System.Environment.CurrentDirectory & "\EDICartaPorteXML\Procesados"

        Dim filename = FilePath.Split("\").Last
        ' path is FilePath without its last segment (C:\in\a.xml gives C:\in); this folder, not
        ' the full path, goes into the FilePath column.
        Dim path = FilePath.Replace("\" & filename, "")
        Try
            If EntityEDICP IsNot Nothing Then
                With dtr
                    dtr("FileName") = FilePath.Split("\").Last
                    dtr("Version") = EntityEDICP.Version
                    dtr("IdentificadorUUID") = EntityEDICP.IdentificadorUUID
                    dtr("S_NumeroGuiaIdentificacion") = EntityEDICP.S_NumeroGuiaIdentificacion
                    dtr("S_DescripcionGuiaIdentificacion") = EntityEDICP.S_DescripcionGuiaIdentificacion
                    dtr("S_PesoGuiaIdentificacion") = EntityEDICP.S_PesoGuiaIdentificacion
                    dtr("Instruccion") = EntityEDICP.Instruccion
                    dtr("S_RFCRemitente") = EntityEDICP.S_RFCRemitente
                    dtr("RFCContratante") = EntityEDICP.RFCContratante
                    dtr("RFCPagador") = EntityEDICP.RFCPagador
                    dtr("IDRemitente") = EntityEDICP.IDRemitente
                    dtr("IDContratante") = EntityEDICP.IDContratante
                    dtr("IDPagador") = EntityEDICP.IDPagador
                    dtr("SecuenciaEntradaOSalidaDelPais") = EntityEDICP.SecuenciaEntradaOSalidaDelPais
                    dtr("S_NombreRemitente") = EntityEDICP.S_NombreRemitente
                    dtr("S_NumRegIdTrib") = EntityEDICP.S_NumRegIdTrib
                    dtr("S_ResidenciaFiscal") = EntityEDICP.S_ResidenciaFiscal
                    ' S_TranspInternacional is a Boolean set from the value 0 by
                    ' SetDataEntityEDICartaPorte.
                    dtr("S_TranspInternacional") = EntityEDICP.S_TranspInternacional
                    dtr("S_EntradaMercancia") = EntityEDICP.S_EntradaMercancia
                    dtr("S_SalidaMercancia") = EntityEDICP.S_SalidaMercancia
                    dtr("S_ViaEntrada") = EntityEDICP.S_ViaEntrada
                    dtr("S_ViaSalida") = EntityEDICP.S_ViaSalida
                    dtr("S_PaisOrigen") = EntityEDICP.S_PaisOrigen
                    dtr("S_PaisDestino") = EntityEDICP.S_PaisDestino
                    dtr("FilePath") = path
                    dtr("ResultMessage") = "Importado Correctamente"
                    dtr("IsImport") = "1"
                End With

                ' The file is moved before the row is added. If the move fails, the catch below
                ' still adds the row, now carrying the exception message.
                MoveXML(FilePath, ProcessedMessage)
                dtResumen.Rows.Add(dtr)
                Return dtResumen

            Else
                dtr("FileName") = FilePath.Split("\").Last
                dtr("FilePath") = path
                dtr("IsImport") = "0"
                dtr("ResultMessage") = "No se pudo importar correctamente. Favor de verificarel el xml."
                MoveXML(FilePath, ToReviewPath)

                dtResumen.Rows.Add(dtr)
                Return dtResumen
            End If
        Catch ex As Exception
            ' On any failure the exception message replaces ResultMessage and the row is added
            ' exactly once; a RowState of Detached shows that Rows.Add has not run yet.
            dtr("ResultMessage") = ex.Message
            If dtr.RowState = DataRowState.Detached Then dtResumen.Rows.Add(dtr)
            Return dtResumen
        End Try


    End Function

    ''' <summary>
    ''' Moves a file into NewFilePath under its own name, first deleting any file of that name there
    ''' so File.Move does not fail on a clash. A missing source file is ignored. NewFilePath is
    ''' joined with a backslash and must already exist.
    ''' </summary>
    Sub MoveXML(FilePath As String, NewFilePath As String)
        Dim completePath As String = NewFilePath + "\" + FilePath.Split("\").Last
        Try
            If File.Exists(FilePath) Then
                If File.Exists(completePath) Then
                    File.Delete(completePath)
                End If
                File.Move(FilePath, completePath)
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("MoveXML: {0}", ex.Message), ex)
        End Try
    End Sub

#End Region


#End Region
End Class
End Namespace
