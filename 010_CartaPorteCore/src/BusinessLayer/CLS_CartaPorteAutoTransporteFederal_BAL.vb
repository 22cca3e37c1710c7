' Defines a book that records vehicle data for a carta porte: a header of permit, vehicle, plate
' and insurance fields, plus a detail list of trailers with sub-type and plate. The class wraps
' one data-layer object that holds the connection string and book name, and it passes entity reads
' and saves straight through to it. It builds the book structure from a hard-coded field template
' and registers lookup helps and field imports for the book. A family of get-or-create methods
' builds integrator configurations keyed by series and operation type, then attaches a subset and
' a fixed set of capture pages to each. The integrator, page and subset steps look for an existing
' record first and only save when none is found, so they can be run again against the same
' database without adding copies.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks


Namespace BusinessLayer
    ''' <summary>
    ''' Business-layer entry point for this book. Each instance owns its own data-layer object, and
    ''' the integrator methods share the TipoFrefactura field, so one instance carries state between
    ''' calls.
    ''' </summary>
    Public Class CLS_CartaPorteAutoTransporteFederal_BAL

        ''' <summary>
        ''' Copied into Template.Version by GetBookStructure. Changing it changes the version
        ''' stamped on every structure this class produces.
        ''' </summary>
        Public Const TemplateVersion As String = "1.0.0.3"

        ''' <summary>
        ''' Created in the constructor and never replaced here. ConnectionString, BookName,
        ''' GetEntityObject, GetEntityHeader, GetEntityDetail and Save all reach the database
        ''' through this object. It is Protected, so derived classes use the same instance.
        ''' </summary>
        Protected m_CartaPorteAutoTransporteFederal_DAL As CartaPorteCore.DataLayer.CLS_CartaPorteAutoTransporteFederal_DAL

        ''' <summary>
        ''' The four prefixes that end in "_" are followed directly by the series name, then "_",
        ''' then the first letter of the operation type. For example, OperationType 1 with series
        ''' "A" gives "CP_PTP_ATF_NAC_A_I".
        ''' </summary>
        Public Const DefaultIntegrator_PropietarioTP_ATF_NAC As String = "CP_PTP_ATF_NAC_"
        Public Const DefaultIntegrator_PropietarioTC_ATF_NAC As String = "CP_PTC_ATF_NAC_"
        ''' <summary>
        ''' Unlike the other prefixes, this one is used as the whole key with no series or type
        ''' suffix, so getOrCreateIntegradorPropietarioPL_ATF_NAC only ever finds or creates one
        ''' configuration.
        ''' </summary>
        Public Const DefaultIntegrator_PropietarioPL_ATF_NAC As String = "CP_PPL_ATF_NAC"
        Public Const DefaultIntegrator_TransportistaTP_ATF_NAC As String = "CP_TTP_ATF_NAC_"
        Public Const DefaultIntegrator_LogisticaTC_ATF_NAC As String = "CP_LTC_ATF_NAC_"
        ''' <summary>
        ''' Shared by the four series-based integrator methods. It is set only when OperationType is
        ''' 1 ("INGRESO") or 5 ("TRASLADO"). For any other value it keeps whatever an earlier call
        ''' on this instance left in it, so the key that is built depends on the call history.
        ''' </summary>
        Private TipoFrefactura As String = String.Empty
        ''' <summary>
        ''' Has no storage of its own. Reading and writing go straight to the data-layer object, so
        ''' the value seen here is always the one the data layer will use.
        ''' </summary>
        Public Property ConnectionString() As String
            Get
                Return m_CartaPorteAutoTransporteFederal_DAL.ConnectionString
            End Get
            Set(ByVal value As String)
                m_CartaPorteAutoTransporteFederal_DAL.ConnectionString = value
            End Set
        End Property

        ''' <summary>
        ''' Read-only and taken from the data layer. The class uses it as the header table name, the
        ''' base of the detail table name, the template description, the target of the help
        ''' registrations, the source book of the imports, and the book of the AutoTrasporteFederal
        ''' page.
        ''' </summary>
        Public ReadOnly Property BookName() As String
            Get
                Return m_CartaPorteAutoTransporteFederal_DAL.BookName
            End Get
        End Property
        ''' <summary>
        ''' Builds the data-layer object, which every delegating member needs before it can be used.
        ''' </summary>
        Public Sub New()
            m_CartaPorteAutoTransporteFederal_DAL = New CartaPorteCore.DataLayer.CLS_CartaPorteAutoTransporteFederal_DAL
        End Sub
        ''' <summary>
        ''' Builds the full book description by combining book info with the template from
        ''' GetTemplateFields. AssemblyName is passed through unchanged to CLS_BookStructure.
        ''' </summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Try
                ' The structure name is the book name with "Book " in front. A book named "X"
                ' gives "Book X".
                Dim Structurename As String = String.Format("Book {0}", BookName)

                Dim BookInfo As New CLS_BookInfo
                BookInfo.Name = BookName
                BookInfo.Description = "Información de autotransporte de carga federal, por medio del cual se transportan los bienes o mercancías."
                BookInfo.HeaderTableName = BookName
                ' The detail table is named after the header table plus the suffix "DET", so both
                ' tables follow any change to BookName.
                BookInfo.DetailTableName = BookName & "DET"
                BookInfo.Status = CLS_BookInfo.eStatus.Active

                Dim Template As New CLS_Template
                Template.Version = TemplateVersion
                Template.Description = BookName
                ' Goes through the Overridable GetTemplateFields, so a derived class's field list
                ' is what lands in the structure.
                Template.Fields = GetTemplateFields()

                Return New CLS_BookStructure(AssemblyName, BookInfo, Structurename, Template)
            Catch ex As Exception
                ' Writes the prefixed message to the console, then throws a new Exception that
                ' carries only that message text. The original exception type and its inner
                ' details are not attached.
                Dim Message As String = String.Format("GetBookStructure: {0}", ex.Message)
                Console.WriteLine(Message)
                Throw New Exception(Message)
            End Try
        End Function
        ''' <summary>
        ''' Builds all 20 template fields in a fixed order: 14 visible header fields, 3 hidden ids,
        ''' the 2 trailer fields and 1 more hidden id. The order matters because each TabIndex, and
        ''' each hidden field's Coord_Y, comes from the collection count at the moment the field is
        ''' added. Inserting a field in the middle shifts every later value. The method returns a
        ''' new collection on each call.
        ''' </summary>
        Public Overridable Function GetTemplateFields() As CLS_Template_Field_Collection
            Dim Template_Field_Collection As CLS_Template_Field_Collection = New CLS_Template_Field_Collection

            ' One variable is reused, but every block assigns a New instance before setting
            ' properties, so the entries in the collection never share an object.
            Dim TemplateFields As CLS_Template_Fields = Nothing
            TemplateFields = New CLS_Template_Fields
            TemplateFields.Description = "AutoTransp. Federal"
            TemplateFields.SectionType = "E"
            TemplateFields.FieldType = "CLAVE"
            TemplateFields.FieldName = "AutoTransporteFederal"
            ' The first field sets no TabIndex. By the Count*4 rule used below it would get 0
            ' anyway.
            TemplateFields.Coord_X = 15
            TemplateFields.Coord_Y = 5
            TemplateFields.Width = 112
            Template_Field_Collection.Add(TemplateFields)

            TemplateFields = New CLS_Template_Fields
            TemplateFields.Description = "Permiso SCT"
            TemplateFields.SectionType = "E"
            TemplateFields.FieldType = "CLAVE"
            ' TabIndex is Count*4, taken before the Add. This second field gets 1*4 = 4, the third
            ' gets 8, and so on, in steps of 4 in the order the fields are added.
            TemplateFields.TabIndex = Template_Field_Collection.Count * 4
            TemplateFields.FieldName = "PermisoSCT"
            ' Visible header fields sit on a rough grid. Columns are near X 13, 300 and 600. Rows
            ' are at Y 5, 26, 47, 68, 89, 110 and 131, which are 21 apart.
            TemplateFields.Coord_X = 300
            TemplateFields.Coord_Y = 5
            TemplateFields.Width = 112
            ' PermisoSCT, NumPermisoSCT, ConfigVehicular, PesoBrutoVehicular, PlacaVM,
            ' AnioModeloVM, NumPolizaSeguro, NombreAseguradora, SubTipoRemolque and Placa are the
            ' fields marked mandatory. Every other field leaves isMandatory unset.
            TemplateFields.isMandatory = True
            Template_Field_Collection.Add(TemplateFields)

            TemplateFields = New CLS_Template_Fields
            TemplateFields.Description = "Núm. Permiso SCT"
            TemplateFields.SectionType = "E"
            TemplateFields.FieldType = "TEXTO"
            ' Only TEXTO fields set Length here: 50 for permit numbers, plates and insurer names,
            ' and 30 for policy numbers.
            TemplateFields.Length = 50
            TemplateFields.TabIndex = Template_Field_Collection.Count * 4
            TemplateFields.FieldName = "NumPermisoSCT"
            TemplateFields.Coord_X = 600
            TemplateFields.Coord_Y = 5
            TemplateFields.Width = 112
            TemplateFields.isMandatory = True
            Template_Field_Collection.Add(TemplateFields)

            TemplateFields = New CLS_Template_Fields
            TemplateFields.Description = "Config. Vehicular"
            TemplateFields.SectionType = "E"
            TemplateFields.FieldType = "CLAVE"
            TemplateFields.TabIndex = Template_Field_Collection.Count * 4
            TemplateFields.FieldName = "ConfigVehicular"
            TemplateFields.Coord_X = 13
            TemplateFields.Coord_Y = 26
            TemplateFields.Width = 112
            TemplateFields.isMandatory = True
            Template_Field_Collection.Add(TemplateFields)

            TemplateFields = New CLS_Template_Fields
            TemplateFields.Description = "Peso Bruto Vehicular (TON)"
            ' This is the only field given Documentation text.
            TemplateFields.Documentation = "Peso bruto vehicular permitido en toneladas para autotransporte de acuerdo a la NOM-SCT-012-2017 en el traslado de bienes."
            TemplateFields.SectionType = "E"
            TemplateFields.FieldType = "NUMERO"
            TemplateFields.TabIndex = Template_Field_Collection.Count * 4
            ' NUMERO fields are the ones given a Letter. The letters used here are A to F, with
            ' "D" appearing twice.
            TemplateFields.Letter = "F"
            TemplateFields.FieldName = "PesoBrutoVehicular"
            TemplateFields.Coord_X = 13
            TemplateFields.Coord_Y = 47
            TemplateFields.Width = 112
            TemplateFields.isMandatory = True
            ' This is the only field with a Validation rule, the string ">0". The form layer that
            ' reads the string applies it.
            TemplateFields.Validation = ">0"
            Template_Field_Collection.Add(TemplateFields)

            TemplateFields = New CLS_Template_Fields
            TemplateFields.Description = "Placa VM"
            TemplateFields.SectionType = "E"
            TemplateFields.FieldType = "TEXTO"
            TemplateFields.Length = 50
            TemplateFields.TabIndex = Template_Field_Collection.Count * 4
            TemplateFields.FieldName = "PlacaVM"
            TemplateFields.Coord_X = 300
            TemplateFields.Coord_Y = 26
            TemplateFields.Width = 112
            TemplateFields.isMandatory = True
            Template_Field_Collection.Add(TemplateFields)

            TemplateFields = New CLS_Template_Fields
            TemplateFields.Description = "Año Modelo VM"
            TemplateFields.SectionType = "E"
            TemplateFields.FieldType = "NUMERO"
            TemplateFields.TabIndex = Template_Field_Collection.Count * 4
            ' The model year is a NUMERO field placed in the third column of the second row, Y 26.
            TemplateFields.Letter = "D"
            TemplateFields.FieldName = "AnioModeloVM"
            TemplateFields.Coord_X = 600
            TemplateFields.Coord_Y = 26
            TemplateFields.Width = 112
            TemplateFields.isMandatory = True
            Template_Field_Collection.Add(TemplateFields)

            TemplateFields = New CLS_Template_Fields
            TemplateFields.Description = "Póliza Seg. Resp. Civ."
            TemplateFields.SectionType = "E"
            TemplateFields.FieldType = "TEXTO"
            TemplateFields.Length = 30
            TemplateFields.TabIndex = Template_Field_Collection.Count * 4
            TemplateFields.FieldName = "NumPolizaSeguro"
            TemplateFields.Coord_X = 11
            TemplateFields.Coord_Y = 68
            TemplateFields.Width = 112
            TemplateFields.isMandatory = True
            Template_Field_Collection.Add(TemplateFields)

            TemplateFields = New CLS_Template_Fields
            TemplateFields.Description = "Nombre Aseg. Resp. Civ."
            TemplateFields.SectionType = "E"
            TemplateFields.FieldType = "TEXTO"
            TemplateFields.Length = 50
            TemplateFields.TabIndex = Template_Field_Collection.Count * 4
            TemplateFields.FieldName = "NombreAseguradora"
            TemplateFields.Coord_X = 278
            TemplateFields.Coord_Y = 68
            TemplateFields.Width = 112
            TemplateFields.isMandatory = True
            Template_Field_Collection.Add(TemplateFields)

            TemplateFields = New CLS_Template_Fields
            TemplateFields.Description = "Póliza Seg. Med. Amb."
            TemplateFields.SectionType = "E"
            TemplateFields.FieldType = "TEXTO"
            TemplateFields.Length = 30
            TemplateFields.TabIndex = Template_Field_Collection.Count * 4
            TemplateFields.FieldName = "PolizaMedAmbiente"
            ' The environmental and cargo policy and insurer fields, and PrimaSeguro after them,
            ' set no isMandatory, unlike the civil liability pair above.
            TemplateFields.Coord_X = 5
            TemplateFields.Coord_Y = 89
            TemplateFields.Width = 112
            Template_Field_Collection.Add(TemplateFields)

            TemplateFields = New CLS_Template_Fields
            TemplateFields.Description = "Nombre Aseg. Med. Amb."
            TemplateFields.SectionType = "E"
            TemplateFields.FieldType = "TEXTO"
            TemplateFields.Length = 50
            TemplateFields.TabIndex = Template_Field_Collection.Count * 4
            TemplateFields.FieldName = "AseguraMedAmbiente"
            TemplateFields.Coord_X = 272
            TemplateFields.Coord_Y = 89
            TemplateFields.Width = 112
            Template_Field_Collection.Add(TemplateFields)

            TemplateFields = New CLS_Template_Fields
            TemplateFields.Description = "Póliza Seg. Car."
            TemplateFields.SectionType = "E"
            TemplateFields.FieldType = "TEXTO"
            TemplateFields.Length = 30
            TemplateFields.TabIndex = Template_Field_Collection.Count * 4
            TemplateFields.FieldName = "PolizaCarga"
            TemplateFields.Coord_X = 13
            TemplateFields.Coord_Y = 110
            TemplateFields.Width = 112
            Template_Field_Collection.Add(TemplateFields)

            TemplateFields = New CLS_Template_Fields
            TemplateFields.Description = "Nombre Aseg. Car."
            TemplateFields.SectionType = "E"
            TemplateFields.FieldType = "TEXTO"
            TemplateFields.Length = 50
            TemplateFields.TabIndex = Template_Field_Collection.Count * 4
            TemplateFields.FieldName = "AseguraCarga"
            TemplateFields.Coord_X = 300
            TemplateFields.Coord_Y = 110
            TemplateFields.Width = 112
            Template_Field_Collection.Add(TemplateFields)

            TemplateFields = New CLS_Template_Fields
            TemplateFields.Description = "Prima Seguro"
            TemplateFields.SectionType = "E"
            TemplateFields.FieldType = "NUMERO"
            TemplateFields.TabIndex = Template_Field_Collection.Count * 4
            ' PrimaSeguro is the last visible header field. The next three fields are hidden and
            ' placed by formula instead of fixed coordinates.
            TemplateFields.Letter = "E"
            TemplateFields.FieldName = "PrimaSeguro"
            TemplateFields.Coord_X = 13
            TemplateFields.Coord_Y = 131
            TemplateFields.Width = 112
            Template_Field_Collection.Add(TemplateFields)

            TemplateFields = New CLS_Template_Fields
            TemplateFields.Description = "OperacionBookId"
            TemplateFields.SectionType = "E"
            TemplateFields.FieldType = "NUMERO"
            TemplateFields.TabIndex = Template_Field_Collection.Count * 4
            ' Added when Count is 14, so TabIndex is 56 and Coord_Y is 5 + 14*21 = 299. That
            ' continues the 21-pixel row spacing below the visible rows.
            TemplateFields.Letter = "A"
            ' The page builders below map the parent field CVE_BLOQ into OperacionBookId, and
            ' NUM_DOC into the next field, OperacionId. Renaming either field breaks those
            ' relations.
            TemplateFields.FieldName = "OperacionBookId"
            TemplateFields.Coord_X = 5
            TemplateFields.Coord_Y = 5 + Template_Field_Collection.Count * 21
            TemplateFields.Width = 112
            TemplateFields.Hide = True
            Template_Field_Collection.Add(TemplateFields)

            TemplateFields = New CLS_Template_Fields
            TemplateFields.Description = "OperacionId"
            TemplateFields.SectionType = "E"
            TemplateFields.FieldType = "NUMERO"
            TemplateFields.TabIndex = Template_Field_Collection.Count * 4
            ' Added when Count is 15, giving TabIndex 60 and Coord_Y 5 + 15*21 = 320.
            TemplateFields.Letter = "B"
            TemplateFields.FieldName = "OperacionId"
            TemplateFields.Coord_X = 5
            TemplateFields.Coord_Y = 5 + Template_Field_Collection.Count * 21
            TemplateFields.Width = 112
            TemplateFields.Hide = True
            Template_Field_Collection.Add(TemplateFields)

            TemplateFields = New CLS_Template_Fields
            TemplateFields.Description = "CartaPorteId"
            TemplateFields.SectionType = "E"
            TemplateFields.FieldType = "NUMERO"
            TemplateFields.TabIndex = Template_Field_Collection.Count * 4
            ' Added when Count is 16, giving TabIndex 64 and Coord_Y 5 + 16*21 = 341.
            TemplateFields.Letter = "C"
            TemplateFields.FieldName = "CartaPorteId"
            TemplateFields.Coord_X = 5
            TemplateFields.Coord_Y = 5 + Template_Field_Collection.Count * 21
            TemplateFields.Width = 112
            TemplateFields.Hide = True
            Template_Field_Collection.Add(TemplateFields)


            TemplateFields = New CLS_Template_Fields
            TemplateFields.Description = "Sub-Tipo Remolque"
            ' SubTipoRemolque and Placa are the only fields with SectionType "D". They set no
            ' coordinates, and GetEntityDetail returns CLS_Remolque_Info for detail rows. This one
            ' is added when Count is 17, so its TabIndex is 68.
            TemplateFields.SectionType = "D"
            TemplateFields.FieldType = "CLAVE"
            TemplateFields.TabIndex = Template_Field_Collection.Count * 4
            TemplateFields.FieldName = "SubTipoRemolque"
            TemplateFields.Width = 112
            TemplateFields.isMandatory = True
            Template_Field_Collection.Add(TemplateFields)

            TemplateFields = New CLS_Template_Fields
            TemplateFields.Description = "Placa"
            TemplateFields.SectionType = "D"
            TemplateFields.FieldType = "TEXTO"
            TemplateFields.Length = 50
            ' Added when Count is 18, so TabIndex is 72. Its width is 110, the only width here
            ' other than 112.
            TemplateFields.TabIndex = Template_Field_Collection.Count * 4
            TemplateFields.FieldName = "Placa"
            TemplateFields.Width = 110
            TemplateFields.isMandatory = True
            Template_Field_Collection.Add(TemplateFields)

            TemplateFields = New CLS_Template_Fields
            TemplateFields.Description = "ComprobanteId"
            ' Goes back to SectionType "E" after the two "D" fields. Because it is added last,
            ' when Count is 19, it gets TabIndex 76 and Coord_Y 5 + 19*21 = 404, after the trailer
            ' fields in tab order.
            TemplateFields.SectionType = "E"
            TemplateFields.FieldType = "NUMERO"
            TemplateFields.TabIndex = Template_Field_Collection.Count * 4
            TemplateFields.Letter = "D"
            TemplateFields.FieldName = "ComprobanteId"
            TemplateFields.Coord_X = 5
            TemplateFields.Coord_Y = 5 + Template_Field_Collection.Count * 21
            TemplateFields.Width = 112
            TemplateFields.Hide = True
            Template_Field_Collection.Add(TemplateFields)

            Return Template_Field_Collection
        End Function
        ''' <summary>
        ''' Straight pass-through to the data layer, which loads the entity with this Id.
        ''' </summary>
        Public Function GetEntityObject(ByVal Id As Integer) As CartaPorteCore.EntityObjects.CLS_CartaPorteAutoTransporteFederal_Info
            Return m_CartaPorteAutoTransporteFederal_DAL.GetEntityObject(Id)
        End Function
        ''' <summary>
        ''' Maps one header DataRow to an entity through the data layer. No query runs in this
        ''' class.
        ''' </summary>
        Public Function GetEntityHeader(ByVal row As DataRow) As CartaPorteCore.EntityObjects.CLS_CartaPorteAutoTransporteFederal_Info
            Return m_CartaPorteAutoTransporteFederal_DAL.GetEntityHeader(row)
        End Function
        ''' <summary>
        ''' Maps one detail DataRow to the nested trailer type CLS_Remolque_Info through the data
        ''' layer.
        ''' </summary>
        Public Function GetEntityDetail(ByVal row As DataRow) As CartaPorteCore.EntityObjects.CLS_CartaPorteAutoTransporteFederal_Info.CLS_Remolque_Info
            Return m_CartaPorteAutoTransporteFederal_DAL.GetEntityDetail(row)
        End Function
        ''' <summary>
        ''' Chooses insert or update from the entity's Id. It returns the new Id from Insert, the
        ''' existing Id after an update that reports at least one changed row, or 0 when Update
        ''' reports none.
        ''' </summary>
        Public Function Save(ByVal EntityObject As CartaPorteCore.EntityObjects.CLS_CartaPorteAutoTransporteFederal_Info) As Integer
            Try
                If Not EntityObject Is Nothing Then
                    With EntityObject
                        ' An Id of 0 is the marker for a new record. Any other value, including a
                        ' negative one, goes to Update.
                        If .Id = 0 Then
                            Return m_CartaPorteAutoTransporteFederal_DAL.Insert(EntityObject)
                        Else
                            ' Update's count is turned into the entity Id. For example, Id 17 with
                            ' Update returning 1 gives 17, and Id 17 with Update returning 0 gives
                            ' 0.
                            Return If(m_CartaPorteAutoTransporteFederal_DAL.Update(EntityObject) > 0, .Id, 0)
                        End If
                    End With
                Else
                    ' This throw is inside the Try, so the caller receives it rewrapped as "Save:
                    ' No recibí el parámetro correcto para guardar los datos."
                    Throw New Exception("No recibí el parámetro correcto para guardar los datos.")
                End If
            Catch ex As Exception
                ' Every failure, from the data layer or from the Nothing check, leaves this method
                ' as a plain Exception whose message starts with "Save: ".
                Throw New Exception(String.Format("Save: {0}", ex.Message))
            End Try

        End Function
        ''' <summary>
        ''' Registers lookup helps on five fields of this book, then registers field imports from
        ''' this book into "eAutoTransporteFederal". The helps are PermisoSCT with a filter,
        ''' ConfigVehicular, AutoTransporteFederal and SubTipoRemolque. Any failure is rewrapped
        ''' with the method name.
        ''' </summary>
        Public Sub GetOrCreateHelpsAutoTransporteFederal()
            Try
                ' One CLS_Funciones instance serves all the help registrations. The imports
                ' further down use a second instance.
                Dim Funciones As New CartaPorteCore.General.CLS_Funciones
                Dim DataFields As New ArrayList()

                'Notas
                '* Los helps son con formato Permisos-Nombre_corto_Catalogo
                '* Los replace_text de los helps anteriormente era con el nombre del catalogo y eso se volvió obsoleto hay que delimitar por los nombres cortos.

                ' cat_tipo_permiso
                ' Se utiliza un filtro por ser un catálogo completo y éste sólo tendra clave 01 (TPAF01 y TPAF02)
                Dim HelpId As Integer = Funciones.GetOrCreateFilterHelp("Permiso SCT-AutoTransporteFederal", String.Format("[{0}] LIKE '%01%'", "CLAVE_TRANSPORTE"), "@ftro1", "CLAVE_TRANSPORTE", "Clave de Transporte", "TEXTO", "LIKE", "01", "c_TipoPermiso")
                ' The column list goes with the help created through GetOrCreateFilterHelp. Its
                ' HelpId is passed into this registration, so the PermisoSCT help is bound to the
                ' rows that filter keeps.
                DataFields.Add("CLAVE")
                DataFields.Add("DESCRIPCION")
                ' This is the only help registration that passes a non-zero HelpId. The others
                ' pass 0 and no filter help.
                Funciones.GetOrCreateHelpFields(BookName, "c_TipoPermiso", "Permiso-SCT-AutoTransporteFederal", "PermisoSCT", DataFields, String.Empty, String.Empty, HelpId)

                ' cat_config_autotransporte
                DataFields = New ArrayList()
                ' The vehicle configuration help shows four columns: CLAVE, DESCRIPCION,
                ' NUMERO_EJES and NUMERO_LLANTAS.
                DataFields.Add("CLAVE")
                DataFields.Add("DESCRIPCION")
                DataFields.Add("NUMERO_EJES")
                DataFields.Add("NUMERO_LLANTAS")
                Funciones.GetOrCreateHelpFields(BookName, "c_ConfigAutoTransporte", "Configuración-de-Autotransporte", "ConfigVehicular", DataFields, String.Empty, String.Empty, 0)


                'VIEW_AUTO_TRANSPORTE_FED
                DataFields = New ArrayList()
                ' The AutoTransporteFederal field looks up records of "eAutoTransporteFederal" by
                ' Clave and PlacaVM. That is the same book the imports below use as their header
                ' book.
                DataFields.Add("Clave")
                DataFields.Add("PlacaVM")
                Funciones.GetOrCreateHelpFields(BookName, "eAutoTransporteFederal", "AutoTransporte-Federal", "AutoTransporteFederal", DataFields, String.Empty, String.Empty, 0)


                'CAT_SUB_TIPO_REM
                DataFields = New ArrayList()
                ' The trailer sub-type help is attached to SubTipoRemolque, a field with
                ' SectionType "D".
                DataFields.Add("CLAVE")
                DataFields.Add("DESCRIPCION")
                Funciones.GetOrCreateHelpFields(BookName, "c_SubTipoRem", "SubTipo_de_Remolque", "SubTipoRemolque", DataFields, String.Empty, String.Empty, 0)


                'Auto Transporte Federal
                Dim Funciones2 As New CartaPorteCore.General.CLS_Funciones
                ' The first import maps AutoTransporteFederal into Clave of
                ' "eAutoTransporteFederal". It is the only one with LlenarCampoPrincipal True, and
                ' it is registered before all the others.
                Dim CampoOrigen As String = "AutoTransporteFederal"
                Dim CampoDestino As String = "Clave"
                Dim LibroOrigen As String = BookName
                Dim LibroHeader As String = "eAutoTransporteFederal"
                Dim LlenarCampoPrincipal As Boolean = True
                ' Registered before the twelve same-name mappings, whose variables are declared
                ' next and whose calls come after the declarations.
                Funciones2.GetOrCreateDocumentImport(CampoOrigen, CampoDestino, LibroOrigen, LibroHeader, LlenarCampoPrincipal)

                ' Each of the twelve following blocks maps a header field of this book to the
                ' field with the same name in "eAutoTransporteFederal", with LlenarCampoPrincipal
                ' False. Adding a mapping means adding both a block and its call.
                Dim CampoOrigen2 As String = "PermisoSCT"
                Dim CampoDestino2 As String = "PermisoSCT"
                Dim LibroOrigen2 As String = BookName
                Dim LibroHeader2 As String = "eAutoTransporteFederal"
                Dim LlenarCampoPrincipal2 As Boolean = False

                Dim CampoOrigen3 As String = "NumPolizaSeguro"
                Dim CampoDestino3 As String = "NumPolizaSeguro"
                Dim LibroOrigen3 As String = BookName
                Dim LibroHeader3 As String = "eAutoTransporteFederal"
                Dim LlenarCampoPrincipal3 As Boolean = False

                Dim CampoOrigen4 As String = "ConfigVehicular"
                Dim CampoDestino4 As String = "ConfigVehicular"
                Dim LibroOrigen4 As String = BookName
                Dim LibroHeader4 As String = "eAutoTransporteFederal"
                Dim LlenarCampoPrincipal4 As Boolean = False

                Dim CampoOrigen5 As String = "NumPermisoSCT"
                Dim CampoDestino5 As String = "NumPermisoSCT"
                Dim LibroOrigen5 As String = BookName
                Dim LibroHeader5 As String = "eAutoTransporteFederal"
                Dim LlenarCampoPrincipal5 As Boolean = False

                Dim CampoOrigen6 As String = "NombreAseguradora"
                Dim CampoDestino6 As String = "NombreAseguradora"
                Dim LibroOrigen6 As String = BookName
                Dim LibroHeader6 As String = "eAutoTransporteFederal"
                Dim LlenarCampoPrincipal6 As Boolean = False

                Dim CampoOrigen7 As String = "PlacaVM"
                Dim CampoDestino7 As String = "PlacaVM"
                Dim LibroOrigen7 As String = BookName
                Dim LibroHeader7 As String = "eAutoTransporteFederal"
                Dim LlenarCampoPrincipal7 As Boolean = False

                Dim CampoOrigen8 As String = "AnioModeloVM"
                Dim CampoDestino8 As String = "AnioModeloVM"
                Dim LibroOrigen8 As String = BookName
                Dim LibroHeader8 As String = "eAutoTransporteFederal"
                Dim LlenarCampoPrincipal8 As Boolean = False

                Dim CampoOrigen9 As String = "AseguraMedAmbiente"
                Dim CampoDestino9 As String = "AseguraMedAmbiente"
                Dim LibroOrigen9 As String = BookName
                Dim LibroHeader9 As String = "eAutoTransporteFederal"
                Dim LlenarCampoPrincipal9 As Boolean = False

                Dim CampoOrigen10 As String = "PolizaMedAmbiente"
                Dim CampoDestino10 As String = "PolizaMedAmbiente"
                Dim LibroOrigen10 As String = BookName
                Dim LibroHeader10 As String = "eAutoTransporteFederal"
                Dim LlenarCampoPrincipal10 As Boolean = False

                Dim CampoOrigen11 As String = "AseguraCarga"
                Dim CampoDestino11 As String = "AseguraCarga"
                Dim LibroOrigen11 As String = BookName
                Dim LibroHeader11 As String = "eAutoTransporteFederal"
                Dim LlenarCampoPrincipal11 As Boolean = False

                Dim CampoOrigen12 As String = "PolizaCarga"
                Dim CampoDestino12 As String = "PolizaCarga"
                Dim LibroOrigen12 As String = BookName
                Dim LibroHeader12 As String = "eAutoTransporteFederal"
                Dim LlenarCampoPrincipal12 As Boolean = False


                Dim CampoOrigen13 As String = "PrimaSeguro"
                Dim CampoDestino13 As String = "PrimaSeguro"
                Dim LibroOrigen13 As String = BookName
                Dim LibroHeader13 As String = "eAutoTransporteFederal"
                Dim LlenarCampoPrincipal13 As Boolean = False

                ' The twelve calls run in numbering order, 2 through 13. Of the visible header
                ' fields, PesoBrutoVehicular is the one not among them.
                Funciones2.GetOrCreateDocumentImport(CampoOrigen2, CampoDestino2, LibroOrigen2, LibroHeader2, LlenarCampoPrincipal2)
                Funciones2.GetOrCreateDocumentImport(CampoOrigen3, CampoDestino3, LibroOrigen3, LibroHeader3, LlenarCampoPrincipal3)
                Funciones2.GetOrCreateDocumentImport(CampoOrigen4, CampoDestino4, LibroOrigen4, LibroHeader4, LlenarCampoPrincipal4)
                Funciones2.GetOrCreateDocumentImport(CampoOrigen5, CampoDestino5, LibroOrigen5, LibroHeader5, LlenarCampoPrincipal5)
                Funciones2.GetOrCreateDocumentImport(CampoOrigen6, CampoDestino6, LibroOrigen6, LibroHeader6, LlenarCampoPrincipal6)
                Funciones2.GetOrCreateDocumentImport(CampoOrigen7, CampoDestino7, LibroOrigen7, LibroHeader7, LlenarCampoPrincipal7)
                Funciones2.GetOrCreateDocumentImport(CampoOrigen8, CampoDestino8, LibroOrigen8, LibroHeader8, LlenarCampoPrincipal8)
                Funciones2.GetOrCreateDocumentImport(CampoOrigen9, CampoDestino9, LibroOrigen9, LibroHeader9, LlenarCampoPrincipal9)
                Funciones2.GetOrCreateDocumentImport(CampoOrigen10, CampoDestino10, LibroOrigen10, LibroHeader10, LlenarCampoPrincipal10)
                Funciones2.GetOrCreateDocumentImport(CampoOrigen11, CampoDestino11, LibroOrigen11, LibroHeader11, LlenarCampoPrincipal11)
                Funciones2.GetOrCreateDocumentImport(CampoOrigen12, CampoDestino12, LibroOrigen12, LibroHeader12, LlenarCampoPrincipal12)
                Funciones2.GetOrCreateDocumentImport(CampoOrigen13, CampoDestino13, LibroOrigen13, LibroHeader13, LlenarCampoPrincipal13)

            Catch ex As Exception
                ' Only the message text of the failing step is kept, behind the method name as a
                ' prefix.
                Throw New Exception(String.Format("GetOrCreateHelpsAutoTransporteFederal: {0}", ex.Message))
            End Try
        End Sub
        ''' <summary>
        ''' Finds or creates the CLS_TAB_EST record for a book and returns its Id. When the book
        ''' name has no Id greater than 0, it returns 0 without looking up or inserting anything.
        ''' </summary>
        Private Shared Function GetOrCreateTabEstId(ByVal bookname As String) As Integer
            Try
                Dim BTPVenta_BAL As New CLS_Book
                Dim TabEstId As Integer

                ' Resolves the book's numeric Id by name. The Id becomes part of the lookup code
                ' below.
                Dim BookId As Integer = BTPVenta_BAL.GetId(bookname)
                If BookId > 0 Then
                    Dim TabEst_Info As New CLS_TabEstInfo
                    ' The code is "NUM_PLLA" followed by the book Id, so book Id 42 gives
                    ' "NUM_PLLA42". The description and table name are both the book name.
                    TabEst_Info.Code = "NUM_PLLA" & CStr(BookId)
                    TabEst_Info.Description = bookname
                    TabEst_Info.TableName = bookname

                    Dim BTPVenta_DAL As New CLS_TAB_EST
                    ' FindBy uses the filled object as its search criteria. When it returns
                    ' several records, the first one's Id is used.
                    Dim BTPVenta_Info_Collection As List(Of CLS_TabEstInfo) = BTPVenta_DAL.FindBy(TabEst_Info)

                    If Not BTPVenta_Info_Collection Is Nothing AndAlso BTPVenta_Info_Collection.Count > 0 Then
                        TabEstId = BTPVenta_Info_Collection.Item(0).Id
                    Else
                        ' When nothing is found, the insert result becomes the returned Id.
                        TabEstId = BTPVenta_DAL.Insert(TabEst_Info)
                    End If
                Else
                    TabEstId = 0
                End If

                Return TabEstId
            Catch ex As Exception
                Throw New Exception(String.Format("GetOrCreateTabEstId: {0}", ex.Message))
            End Try
        End Function
#Region "CLS_IntegradorTimbreXML_BAL"

#Region "IntegradorTimbreXLM"

        ''' <summary>
        ''' Gets or creates the integrator configuration for this series and operation type, then
        ''' makes sure a subset and five capture pages exist under its key. The pages are
        ''' CartaPorteGeneral, Mercancias, Ubicaciones, AutoTrasporteFederal and Operadores.
        ''' </summary>
        Public Function getOrCreateIntegradorPropietarioTP_ATF_NAC(ByVal BookNameSerie As String, ByVal SerieName As String, ByVal OperationType As Integer, ByVal Subset_Info As CLS_SubsetInfo) As CLS_IntegratorConfig_Info
            Try
                ' Sets the shared TipoFrefactura field. Only 1 and 5 are mapped here.
                If OperationType = 1 Then
                    TipoFrefactura = "INGRESO"
                ElseIf OperationType = 5 Then
                    TipoFrefactura = "TRASLADO"
                End If
                ' The key ends in the first letter of the type. For example, series "B" with
                ' OperationType 5 gives "CP_PTP_ATF_NAC_B_T".
                Dim IntegradorConfigKey As String = String.Format("{0}{1}_{2}", DefaultIntegrator_PropietarioTP_ATF_NAC, SerieName, TipoFrefactura.Remove(1))

                Dim IntegradorConfig_Info As CLS_IntegratorConfig_Info
                Dim IntegradorConfig_BAL As New CLS_IntegratorConfig_BAL

                Dim IntegratorConfigId As Integer = IntegradorConfig_BAL.GetId(IntegradorConfigKey)
                ' A GetId result of 0 or less is treated as not found.
                If IntegratorConfigId <= 0 Then
                    ' The Name uses the one-letter type and the Description uses the full word.
                    ' ViewKey is "CP_" plus the series, BookName is the series book passed in, and
                    ' scheduling and the email button are off.
                    IntegradorConfig_Info = New CLS_IntegratorConfig_Info With {.Key = IntegradorConfigKey, .Name = String.Format("PROP TRANSP PROPIO ATF NAC {0} {1}", SerieName, TipoFrefactura.Remove(1)), .Description = String.Format("CAPTURA PROPIETARIO CON TRASNPORTE PROPIO DE TIPO AUTOTRANSPORTE FEDERAL NACIONAL DE LA SERIE {0} DE TIPO {1}", SerieName, TipoFrefactura), .ViewKey = String.Format("CP_{0}", SerieName), .BookName = BookNameSerie, .UseSchedule = False, .ScheduleKey = String.Empty, .ShowEmailButton = False}
                    ' Save's return value is stored as the Id, so the object returned has both a
                    ' Key and an Id.
                    IntegradorConfig_Info.Id = IntegradorConfig_BAL.Save(IntegradorConfig_Info)
                Else
                    ' An existing configuration is loaded as stored. The Name and Description text
                    ' built above only applies when a record is first created.
                    IntegradorConfig_Info = IntegradorConfig_BAL.GetIntegratorConfig(IntegratorConfigId)
                End If

                ' The subset and the pages are keyed by the configuration Key, so each helper
                ' checks for its own existing record and rerunning does not duplicate them.
                SaveSubsetIntegrador(Subset_Info, IntegradorConfig_Info.Key)
                SavePagesIntegradorCartaPorteGeneral(IntegradorConfig_Info)
                SavePagesIntegradorMercancias(IntegradorConfig_Info)
                SavePagesIntegradorUbicaciones(IntegradorConfig_Info)
                SavePagesIntegradorATF(IntegradorConfig_Info)
                SavePagesIntegradorOperadores(IntegradorConfig_Info)

                Return IntegradorConfig_Info
            Catch ex As Exception
                Throw New Exception(String.Format("getOrCreateIntegradorPropietarioTP_ATF_NAC: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Same flow as the PropietarioTP method, with the "CP_PTC_ATF_NAC_" prefix, its own name
        ''' and description text, and an Arrendatarios page added after Operadores.
        ''' </summary>
        Public Function getOrCreateIntegradorPropietarioTC_ATF_NAC(ByVal BookNameSerie As String, ByVal SerieName As String, ByVal OperationType As Integer, ByVal Subset_Info As CLS_SubsetInfo) As CLS_IntegratorConfig_Info
            Try
                If OperationType = 1 Then
                    TipoFrefactura = "INGRESO"
                ElseIf OperationType = 5 Then
                    TipoFrefactura = "TRASLADO"
                End If
                ' For example, series "A" with OperationType 1 gives "CP_PTC_ATF_NAC_A_I".
                Dim IntegradorConfigKey As String = String.Format("{0}{1}_{2}", DefaultIntegrator_PropietarioTC_ATF_NAC, SerieName, TipoFrefactura.Remove(1))

                Dim IntegradorConfig_Info As CLS_IntegratorConfig_Info
                Dim IntegradorConfig_BAL As New CLS_IntegratorConfig_BAL

                Dim IntegratorConfigId As Integer = IntegradorConfig_BAL.GetId(IntegradorConfigKey)
                If IntegratorConfigId <= 0 Then
                    IntegradorConfig_Info = New CLS_IntegratorConfig_Info With {.Key = IntegradorConfigKey, .Name = String.Format("PROP TRASNP CONTRATADO ATF NAC {0} {1}", SerieName, TipoFrefactura.Remove(1)), .Description = String.Format("CAPTURA PROPIETARIO CON TRASNPORTE CONTRATADO DE TIPO AUTOTRANSPORTE FEDERAL NACIONAL DE LA SERIE {0} DE TIPO {1}", SerieName, TipoFrefactura), .ViewKey = String.Format("CP_{0}", SerieName), .BookName = BookNameSerie, .UseSchedule = False, .ScheduleKey = String.Empty, .ShowEmailButton = False}
                    IntegradorConfig_Info.Id = IntegradorConfig_BAL.Save(IntegradorConfig_Info)
                Else
                    IntegradorConfig_Info = IntegradorConfig_BAL.GetIntegratorConfig(IntegratorConfigId)
                End If

                SaveSubsetIntegrador(Subset_Info, IntegradorConfig_Info.Key)
                SavePagesIntegradorCartaPorteGeneral(IntegradorConfig_Info)
                SavePagesIntegradorMercancias(IntegradorConfig_Info)
                SavePagesIntegradorUbicaciones(IntegradorConfig_Info)
                SavePagesIntegradorATF(IntegradorConfig_Info)
                SavePagesIntegradorOperadores(IntegradorConfig_Info)
                ' This sixth page is the one that sets this variant apart from the PropietarioTP
                ' one.
                SavePagesIntegradorArrendatarios(IntegradorConfig_Info)

                Return IntegradorConfig_Info
            Catch ex As Exception
                Throw New Exception(String.Format("getOrCreateIntegradorPropietarioTC_ATF_NAC: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Takes no series or type. It builds the single configuration under the fixed PL key on
        ''' the complement book, with a subset and three pages: CartaPorteGeneral, Mercancias and
        ''' Ubicaciones.
        ''' </summary>
        Public Function getOrCreateIntegradorPropietarioPL_ATF_NAC() As CLS_IntegratorConfig_Info
            Try
                Dim ComplementoCartaPorte_Bal As New CLS_ComplementoCartaPorte_BAL
                ' Creates or fetches the complement view before the configuration is looked up or
                ' saved.
                ComplementoCartaPorte_Bal.GetOrCreateViewCartaPorteATFComplemento()

                Dim IntegradorConfig_BAL As New CLS_IntegratorConfig_BAL

                Dim IntegradorConfig_Info As CLS_IntegratorConfig_Info

                ' Looked up by the constant itself, so every call lands on the same record.
                Dim IntegratorConfigId As Integer = IntegradorConfig_BAL.GetId(DefaultIntegrator_PropietarioPL_ATF_NAC)
                If IntegratorConfigId <= 0 Then
                    ' The book name comes from a new complement data-layer instance, and ViewKey
                    ' is fixed at "CP_ATF_COMP".
                    IntegradorConfig_Info = New CLS_IntegratorConfig_Info With {.Key = DefaultIntegrator_PropietarioPL_ATF_NAC, .Name = "PROP PROVEEDOR DE LOGÍSTICA ATF NAC", .Description = "CAPTURA PROPIETARIO, PROVEEDOR DE LOGÍSTICA DE TIPO AUTOTRANSPORTE FEDERAL NACIONAL", .ViewKey = "CP_ATF_COMP", .BookName = (New CartaPorteCore.DataLayer.CLS_ComplementoCartaPorte_DAL).BookName, .UseSchedule = False, .ScheduleKey = String.Empty, .ShowEmailButton = False}
                    IntegradorConfig_Info.Id = IntegradorConfig_BAL.Save(IntegradorConfig_Info)
                Else
                    IntegradorConfig_Info = IntegradorConfig_BAL.GetIntegratorConfig(IntegratorConfigId)
                End If

                ' The subset comes from the complement's default subset rather than from a caller.
                Dim Subset_Info As CLS_SubsetInfo = ComplementoCartaPorte_Bal.GetOrCreateDefaultSubset

                SaveSubsetIntegrador(Subset_Info, IntegradorConfig_Info.Key)
                SavePagesIntegradorCartaPorteGeneral(IntegradorConfig_Info)
                SavePagesIntegradorMercancias(IntegradorConfig_Info)
                ' There is no AutoTrasporteFederal, Operadores or Arrendatarios page for this
                ' configuration.
                SavePagesIntegradorUbicaciones(IntegradorConfig_Info)

                Return IntegradorConfig_Info
            Catch ex As Exception
                Throw New Exception(String.Format("getOrCreateIntegradorPropietarioPL_ATF_NAC: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Same flow and the same five pages as the PropietarioTP method, with the "CP_PTP"-style
        ''' key built from the "CP_TTP_ATF_NAC_" prefix and its own name and description text.
        ''' </summary>
        Public Function getOrCreateIntegradorTransportistaTP_ATF_NAC(ByVal BookNameSerie As String, ByVal SerieName As String, ByVal OperationType As Integer, ByVal Subset_Info As CLS_SubsetInfo) As CLS_IntegratorConfig_Info
            Try
                If OperationType = 1 Then
                    TipoFrefactura = "INGRESO"
                ElseIf OperationType = 5 Then
                    TipoFrefactura = "TRASLADO"
                End If
                ' For example, series "C" with OperationType 1 gives "CP_TTP_ATF_NAC_C_I".
                Dim IntegradorConfigKey As String = String.Format("{0}{1}_{2}", DefaultIntegrator_TransportistaTP_ATF_NAC, SerieName, TipoFrefactura.Remove(1))

                Dim IntegradorConfig_Info As CLS_IntegratorConfig_Info
                Dim IntegradorConfig_BAL As New CLS_IntegratorConfig_BAL

                Dim IntegratorConfigId As Integer = IntegradorConfig_BAL.GetId(IntegradorConfigKey)
                If IntegratorConfigId <= 0 Then
                    IntegradorConfig_Info = New CLS_IntegratorConfig_Info With {.Key = IntegradorConfigKey, .Name = String.Format("TRANSP PROPIO ATF NAC {0} {1}", SerieName, TipoFrefactura.Remove(1)), .Description = String.Format("CAPTURA TRANSPORTISTA CON TRASNPORTE PROPIO DE TIPO AUTOTRANSPORTE FEDERAL NACIONAL DE LA SERIE {0} DE TIPO {1}", SerieName, TipoFrefactura), .ViewKey = String.Format("CP_{0}", SerieName), .BookName = BookNameSerie, .UseSchedule = False, .ScheduleKey = String.Empty, .ShowEmailButton = False}
                    IntegradorConfig_Info.Id = IntegradorConfig_BAL.Save(IntegradorConfig_Info)
                Else
                    IntegradorConfig_Info = IntegradorConfig_BAL.GetIntegratorConfig(IntegratorConfigId)
                End If

                SaveSubsetIntegrador(Subset_Info, IntegradorConfig_Info.Key)
                SavePagesIntegradorCartaPorteGeneral(IntegradorConfig_Info)
                SavePagesIntegradorMercancias(IntegradorConfig_Info)
                SavePagesIntegradorUbicaciones(IntegradorConfig_Info)
                SavePagesIntegradorATF(IntegradorConfig_Info)
                SavePagesIntegradorOperadores(IntegradorConfig_Info)

                Return IntegradorConfig_Info
            Catch ex As Exception
                Throw New Exception(String.Format("getOrCreateIntegradorTransportistaTP_ATF_NAC: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Same flow and the same six pages as the PropietarioTC method, including Arrendatarios,
        ''' with the "CP_LTC_ATF_NAC_" prefix and its own name and description text.
        ''' </summary>
        Public Function getOrCreateIntegradorLogisticaTC_ATF_NAC(ByVal BookNameSerie As String, ByVal SerieName As String, ByVal OperationType As Integer, ByVal Subset_Info As CLS_SubsetInfo) As CLS_IntegratorConfig_Info
            Try
                If OperationType = 1 Then
                    TipoFrefactura = "INGRESO"
                ElseIf OperationType = 5 Then
                    TipoFrefactura = "TRASLADO"
                End If
                ' For example, series "C" with OperationType 5 gives "CP_LTC_ATF_NAC_C_T".
                Dim IntegradorConfigKey As String = String.Format("{0}{1}_{2}", DefaultIntegrator_LogisticaTC_ATF_NAC, SerieName, TipoFrefactura.Remove(1))

                Dim IntegradorConfig_Info As CLS_IntegratorConfig_Info
                Dim IntegradorConfig_BAL As New CLS_IntegratorConfig_BAL

                Dim IntegratorConfigId As Integer = IntegradorConfig_BAL.GetId(IntegradorConfigKey)
                If IntegratorConfigId <= 0 Then
                    IntegradorConfig_Info = New CLS_IntegratorConfig_Info With {.Key = IntegradorConfigKey, .Name = String.Format("LOGISTICA TRASNP CONTRATADO ATF NAC {0} {1}", SerieName, TipoFrefactura.Remove(1)), .Description = String.Format("CAPTURA LOGISTICA CON TRASNPORTE CONTRATADO DE TIPO AUTOTRANSPORTE FEDERAL NACIONAL DE LA SERIE {0} DE TIPO {1}", SerieName, TipoFrefactura), .ViewKey = String.Format("CP_{0}", SerieName), .BookName = BookNameSerie, .UseSchedule = False, .ScheduleKey = String.Empty, .ShowEmailButton = False}
                    IntegradorConfig_Info.Id = IntegradorConfig_BAL.Save(IntegradorConfig_Info)
                Else
                    IntegradorConfig_Info = IntegradorConfig_BAL.GetIntegratorConfig(IntegratorConfigId)
                End If

                SaveSubsetIntegrador(Subset_Info, IntegradorConfig_Info.Key)
                SavePagesIntegradorCartaPorteGeneral(IntegradorConfig_Info)
                SavePagesIntegradorMercancias(IntegradorConfig_Info)
                SavePagesIntegradorUbicaciones(IntegradorConfig_Info)
                SavePagesIntegradorATF(IntegradorConfig_Info)
                SavePagesIntegradorOperadores(IntegradorConfig_Info)
                SavePagesIntegradorArrendatarios(IntegradorConfig_Info)

                Return IntegradorConfig_Info
            Catch ex As Exception
                Throw New Exception(String.Format("getOrCreateIntegradorLogisticaTC_ATF_NAC: {0}", ex.Message))
            End Try
        End Function

#End Region


        ''' <summary>
        ''' Adds the CartaPorteGeneral page to a configuration only if GetPage finds none for the
        ''' same configuration Key and page name. It is a one-to-one capture page on the complement
        ''' book, with ViewKey "CP_ATF_COMP_NAC".
        ''' </summary>
        Public Sub SavePagesIntegradorCartaPorteGeneral(ByVal IntegradorConfig As CLS_IntegratorConfig_Info)
            Try
                Dim Page_BAL As New CLS_IntegratorPage_BAL

                Dim Page_Info As New CLS_IntegratorPage_Info
                ' The name is half of the lookup key, together with the configuration Key.
                ' Changing it would make configurations that already exist receive a second page
                ' on the next run.
                Page_Info.Name = "CartaPorteGeneral"

                ' Despite its name, this holds the page object or Nothing, not an Id. Only Nothing
                ' leads to a save.
                Dim PageId As CLS_IntegratorPage_Info = Page_BAL.GetPage(IntegradorConfig.Key, Page_Info.Name)
                If PageId Is Nothing Then

                    Page_Info.Description = "Carta Porte General"
                    Page_Info.BookName = (New CLS_ComplementoCartaPorte_BAL).BookName
                    Page_Info.ViewKey = "CP_ATF_COMP_NAC"
                    ' Every page built in this class gets OrderIndex 0.
                    Page_Info.OrderIndex = 0
                    Page_Info.PageType = CLS_IntegratorPage_Info.ePageType.Capture
                    Page_Info.RelationType = CLS_IntegratorPage_Info.eRelationType.OneToOne
                    Page_Info.ConfigurationKey = IntegradorConfig.Key

                    ' Each page built in this class links the parent's CVE_BLOQ to OperacionBookId
                    ' and NUM_DOC to OperacionId. Those two field names must exist in each page's
                    ' book.
                    Page_Info.FieldsRelations = New List(Of CLS_IntegratorPage_Info.CLS_FieldRelation_Info)
                    Page_Info.FieldsRelations.Add(New CLS_IntegratorPage_Info.CLS_FieldRelation_Info With {.ParentFieldName = "CVE_BLOQ", .FieldName = "OperacionBookId"})
                    Page_Info.FieldsRelations.Add(New CLS_IntegratorPage_Info.CLS_FieldRelation_Info With {.ParentFieldName = "NUM_DOC", .FieldName = "OperacionId"})

                    Page_BAL.Save(Page_Info)
                End If

            Catch ex As Exception
                Throw New Exception(String.Format("SavePagesIntegradorMercancias: {0}", ex.Message))
            End Try
        End Sub


        ''' <summary>
        ''' Adds a one-to-many Mercancias page on the merchandise book, with ViewKey
        ''' "CP_ATF_MER_NAC", using the same find-then-save check as CartaPorteGeneral.
        ''' </summary>
        Public Sub SavePagesIntegradorMercancias(ByVal IntegradorConfig As CLS_IntegratorConfig_Info)
            Try
                Dim Page_BAL As New CLS_IntegratorPage_BAL

                Dim Page_Info As New CLS_IntegratorPage_Info
                Page_Info.Name = "Mercancias"

                Dim PageId As CLS_IntegratorPage_Info = Page_BAL.GetPage(IntegradorConfig.Key, Page_Info.Name)
                If PageId Is Nothing Then

                    Page_Info.Description = "Mercancias"
                    Page_Info.BookName = (New CLS_CartaPorteMercancia_BAL).BookName
                    Page_Info.ViewKey = "CP_ATF_MER_NAC"
                    Page_Info.OrderIndex = 0
                    Page_Info.PageType = CLS_IntegratorPage_Info.ePageType.Capture
                    Page_Info.RelationType = CLS_IntegratorPage_Info.eRelationType.OneToMany
                    Page_Info.ConfigurationKey = IntegradorConfig.Key

                    Page_Info.FieldsRelations = New List(Of CLS_IntegratorPage_Info.CLS_FieldRelation_Info)
                    Page_Info.FieldsRelations.Add(New CLS_IntegratorPage_Info.CLS_FieldRelation_Info With {.ParentFieldName = "CVE_BLOQ", .FieldName = "OperacionBookId"})
                    Page_Info.FieldsRelations.Add(New CLS_IntegratorPage_Info.CLS_FieldRelation_Info With {.ParentFieldName = "NUM_DOC", .FieldName = "OperacionId"})

                    Page_BAL.Save(Page_Info)
                End If

            Catch ex As Exception
                Throw New Exception(String.Format("SavePagesIntegradorMercancias: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Adds a one-to-many Ubicaciones page on the location book, with ViewKey
        ''' "CP_ATF_UBICACION", using the same existence check.
        ''' </summary>
        Public Sub SavePagesIntegradorUbicaciones(ByVal IntegradorConfig As CLS_IntegratorConfig_Info)
            Try
                Dim Page_BAL As New CLS_IntegratorPage_BAL

                Dim Page_Info As New CLS_IntegratorPage_Info
                Page_Info.Name = "Ubicaciones"

                Dim PageId As CLS_IntegratorPage_Info = Page_BAL.GetPage(IntegradorConfig.Key, Page_Info.Name)
                If PageId Is Nothing Then

                    Page_Info.Description = "Ubicaciones"
                    Page_Info.BookName = (New CLS_CartaPorteUbicacion_BAL).BookName
                    Page_Info.ViewKey = "CP_ATF_UBICACION"
                    Page_Info.OrderIndex = 0
                    Page_Info.PageType = CLS_IntegratorPage_Info.ePageType.Capture
                    Page_Info.RelationType = CLS_IntegratorPage_Info.eRelationType.OneToMany
                    Page_Info.ConfigurationKey = IntegradorConfig.Key

                    Page_Info.FieldsRelations = New List(Of CLS_IntegratorPage_Info.CLS_FieldRelation_Info)
                    Page_Info.FieldsRelations.Add(New CLS_IntegratorPage_Info.CLS_FieldRelation_Info With {.ParentFieldName = "CVE_BLOQ", .FieldName = "OperacionBookId"})
                    Page_Info.FieldsRelations.Add(New CLS_IntegratorPage_Info.CLS_FieldRelation_Info With {.ParentFieldName = "NUM_DOC", .FieldName = "OperacionId"})


                    Page_BAL.Save(Page_Info)
                End If

            Catch ex As Exception
                Throw New Exception(String.Format("SavePagesIntegradorMercancias: {0}", ex.Message))
            End Try
        End Sub
        ''' <summary>
        ''' Adds the one-to-one page for this class's own book, so it captures the template built by
        ''' GetTemplateFields. Its ViewKey is empty.
        ''' </summary>
        Public Sub SavePagesIntegradorATF(ByVal IntegradorConfig As CLS_IntegratorConfig_Info)
            Try
                Dim Page_BAL As New CLS_IntegratorPage_BAL

                Dim Page_Info As New CLS_IntegratorPage_Info
                ' The page name is spelled "AutoTrasporteFederal", and the lookup matches that
                ' exact string, so changing the spelling creates a new page on existing
                ' configurations.
                Page_Info.Name = "AutoTrasporteFederal"

                Dim PageId As CLS_IntegratorPage_Info = Page_BAL.GetPage(IntegradorConfig.Key, Page_Info.Name)
                If PageId Is Nothing Then

                    Page_Info.Description = "AutoTrasporte Federal"
                    Page_Info.BookName = Me.BookName
                    Page_Info.ViewKey = String.Empty
                    Page_Info.OrderIndex = 0
                    Page_Info.PageType = CLS_IntegratorPage_Info.ePageType.Capture
                    Page_Info.RelationType = CLS_IntegratorPage_Info.eRelationType.OneToOne
                    Page_Info.ConfigurationKey = IntegradorConfig.Key

                    Page_Info.FieldsRelations = New List(Of CLS_IntegratorPage_Info.CLS_FieldRelation_Info)
                    Page_Info.FieldsRelations.Add(New CLS_IntegratorPage_Info.CLS_FieldRelation_Info With {.ParentFieldName = "CVE_BLOQ", .FieldName = "OperacionBookId"})
                    Page_Info.FieldsRelations.Add(New CLS_IntegratorPage_Info.CLS_FieldRelation_Info With {.ParentFieldName = "NUM_DOC", .FieldName = "OperacionId"})

                    Page_BAL.Save(Page_Info)
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("SavePagesIntegradorMercancias: {0}", ex.Message))
            End Try
        End Sub
        ''' <summary>
        ''' Adds a one-to-many Operadores page on the operator book, with an empty ViewKey, only
        ''' when none exists under the configuration Key.
        ''' </summary>
        Public Sub SavePagesIntegradorOperadores(ByVal IntegradorConfig As CLS_IntegratorConfig_Info)
            Try
                Dim Page_BAL As New CLS_IntegratorPage_BAL

                Dim Page_Info As New CLS_IntegratorPage_Info
                Page_Info.Name = "Operadores"

                Dim PageId As CLS_IntegratorPage_Info = Page_BAL.GetPage(IntegradorConfig.Key, Page_Info.Name)
                If PageId Is Nothing Then

                    Page_Info.Description = "Operadores"
                    Page_Info.BookName = (New CLS_CartaPorteOperador_BAL).BookName
                    Page_Info.ViewKey = String.Empty
                    Page_Info.OrderIndex = 0
                    Page_Info.PageType = CLS_IntegratorPage_Info.ePageType.Capture
                    Page_Info.RelationType = CLS_IntegratorPage_Info.eRelationType.OneToMany
                    Page_Info.ConfigurationKey = IntegradorConfig.Key

                    Page_Info.FieldsRelations = New List(Of CLS_IntegratorPage_Info.CLS_FieldRelation_Info)
                    Page_Info.FieldsRelations.Add(New CLS_IntegratorPage_Info.CLS_FieldRelation_Info With {.ParentFieldName = "CVE_BLOQ", .FieldName = "OperacionBookId"})
                    Page_Info.FieldsRelations.Add(New CLS_IntegratorPage_Info.CLS_FieldRelation_Info With {.ParentFieldName = "NUM_DOC", .FieldName = "OperacionId"})

                    Page_BAL.Save(Page_Info)
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("SavePagesIntegradorMercancias: {0}", ex.Message))
            End Try
        End Sub
        ''' <summary>
        ''' Adds a one-to-many Propietarios page on the owner book, with an empty ViewKey, using the
        ''' same existence check and field relations as the other pages.
        ''' </summary>
        Public Sub SavePagesIntegradorPropietarios(ByVal IntegradorConfig As CLS_IntegratorConfig_Info)
            Try
                Dim Page_BAL As New CLS_IntegratorPage_BAL

                Dim Page_Info As New CLS_IntegratorPage_Info
                Page_Info.Name = "Propietarios"

                Dim PageId As CLS_IntegratorPage_Info = Page_BAL.GetPage(IntegradorConfig.Key, Page_Info.Name)
                If PageId Is Nothing Then

                    Page_Info.Description = "Propietarios"
                    Page_Info.BookName = (New CLS_CartaPortePropietario_BAL).BookName
                    Page_Info.ViewKey = String.Empty
                    Page_Info.OrderIndex = 0
                    Page_Info.PageType = CLS_IntegratorPage_Info.ePageType.Capture
                    Page_Info.RelationType = CLS_IntegratorPage_Info.eRelationType.OneToMany
                    Page_Info.ConfigurationKey = IntegradorConfig.Key

                    Page_Info.FieldsRelations = New List(Of CLS_IntegratorPage_Info.CLS_FieldRelation_Info)
                    Page_Info.FieldsRelations.Add(New CLS_IntegratorPage_Info.CLS_FieldRelation_Info With {.ParentFieldName = "CVE_BLOQ", .FieldName = "OperacionBookId"})
                    Page_Info.FieldsRelations.Add(New CLS_IntegratorPage_Info.CLS_FieldRelation_Info With {.ParentFieldName = "NUM_DOC", .FieldName = "OperacionId"})

                    Page_BAL.Save(Page_Info)
                End If

            Catch ex As Exception
                Throw New Exception(String.Format("SavePagesIntegradorMercancias: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Adds a one-to-many Arrendatarios page on the lessee book, with an empty ViewKey. The
        ''' PropietarioTC and LogisticaTC methods call it.
        ''' </summary>
        Public Sub SavePagesIntegradorArrendatarios(ByVal IntegradorConfig As CLS_IntegratorConfig_Info)
            Try
                Dim Page_BAL As New CLS_IntegratorPage_BAL

                Dim Page_Info As New CLS_IntegratorPage_Info
                Page_Info.Name = "Arrendatarios"

                Dim PageId As CLS_IntegratorPage_Info = Page_BAL.GetPage(IntegradorConfig.Key, Page_Info.Name)
                If PageId Is Nothing Then

                    Page_Info.Description = "Arrendatarios"
                    Page_Info.BookName = (New CLS_CartaPorteArrendatario_BAL).BookName
                    Page_Info.ViewKey = String.Empty
                    Page_Info.OrderIndex = 0
                    Page_Info.PageType = CLS_IntegratorPage_Info.ePageType.Capture
                    Page_Info.RelationType = CLS_IntegratorPage_Info.eRelationType.OneToMany
                    Page_Info.ConfigurationKey = IntegradorConfig.Key

                    Page_Info.FieldsRelations = New List(Of CLS_IntegratorPage_Info.CLS_FieldRelation_Info)
                    Page_Info.FieldsRelations.Add(New CLS_IntegratorPage_Info.CLS_FieldRelation_Info With {.ParentFieldName = "CVE_BLOQ", .FieldName = "OperacionBookId"})
                    Page_Info.FieldsRelations.Add(New CLS_IntegratorPage_Info.CLS_FieldRelation_Info With {.ParentFieldName = "NUM_DOC", .FieldName = "OperacionId"})

                    Page_BAL.Save(Page_Info)
                End If

            Catch ex As Exception
                Throw New Exception(String.Format("SavePagesIntegradorMercancias: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Adds a one-to-many Notificados page on the notified-party book, with an empty ViewKey,
        ''' using the same existence check and field relations.
        ''' </summary>
        Public Sub SavePagesIntegradorNotificados(ByVal IntegradorConfig As CLS_IntegratorConfig_Info)
            Try
                Dim Page_BAL As New CLS_IntegratorPage_BAL

                Dim Page_Info As New CLS_IntegratorPage_Info
                Page_Info.Name = "Notificados"

                Dim PageId As CLS_IntegratorPage_Info = Page_BAL.GetPage(IntegradorConfig.Key, Page_Info.Name)
                If PageId Is Nothing Then

                    Page_Info.Description = "Notificados"
                    Page_Info.BookName = (New CLS_CartaPorteNotificado_BAL).BookName
                    Page_Info.ViewKey = String.Empty
                    Page_Info.OrderIndex = 0
                    Page_Info.PageType = CLS_IntegratorPage_Info.ePageType.Capture
                    Page_Info.RelationType = CLS_IntegratorPage_Info.eRelationType.OneToMany
                    Page_Info.ConfigurationKey = IntegradorConfig.Key

                    Page_Info.FieldsRelations = New List(Of CLS_IntegratorPage_Info.CLS_FieldRelation_Info)
                    Page_Info.FieldsRelations.Add(New CLS_IntegratorPage_Info.CLS_FieldRelation_Info With {.ParentFieldName = "CVE_BLOQ", .FieldName = "OperacionBookId"})
                    Page_Info.FieldsRelations.Add(New CLS_IntegratorPage_Info.CLS_FieldRelation_Info With {.ParentFieldName = "NUM_DOC", .FieldName = "OperacionId"})

                    Page_BAL.Save(Page_Info)
                End If

            Catch ex As Exception
                Throw New Exception(String.Format("SavePagesIntegradorMercancias: {0}", ex.Message))
            End Try
        End Sub
        ''' <summary>
        ''' Links a subset to a configuration key, using the subset's Code as SubsetKey and its
        ''' Title as SubsetName. It saves only when GetSubset finds no link for that key and code. A
        ''' Nothing Subset_Info fails at the Code access and is rewrapped like any other error.
        ''' </summary>
        Public Sub SaveSubsetIntegrador(ByVal Subset_Info As CLS_SubsetInfo, ByVal IntegradorKey As String)
            Try
                Dim Subset_BAL As New CLS_IntegratorSubset_BAL
                Dim Subset_Info2 As New CLS_IntegratorSubset_Info

                ' The check uses the pair of configuration key and subset Code, so the same subset
                ' can be linked to several configurations, but only once to each one.
                If Subset_BAL.GetSubset(IntegradorKey, Subset_Info.Code) Is Nothing Then
                    Subset_Info2.SubsetKey = Subset_Info.Code
                    Subset_Info2.SubsetName = Subset_Info.Title
                    Subset_Info2.ConfigurationKey = IntegradorKey
                    Subset_BAL.Save(Subset_Info2)
                End If
            Catch ex As Exception
                ' Only the message text is kept, behind the "SaveSubsetIntegrador: " prefix.
                Throw New Exception(String.Format("SaveSubsetIntegrador: {0}", ex.Message))
            End Try
        End Sub

#End Region
    End Class

End Namespace
