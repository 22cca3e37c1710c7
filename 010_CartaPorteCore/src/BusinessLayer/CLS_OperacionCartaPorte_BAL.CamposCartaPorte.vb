' Builds, on every call, a fresh list of field descriptors for a carta porte. Each descriptor is
' one CLS_Field_Info carrying a section value, a field name and an obligation level, and
' optionally a display label, a lookup book with the key column to read from it, a text pattern
' and the transport types it is tied to. The method takes no input and reads no class state. One
' local variable is reassigned to a new descriptor, configured, then appended, so the list order
' is exactly the source order, section by section.
Option Strict Off
Option Explicit On

Imports System.Collections.Generic


Namespace BusinessLayer
Partial Public Class CLS_OperacionCartaPorte_BAL

    ''' <summary>
    ''' Returns the whole catalogue unfiltered. Nothing here selects by transport type or
    ''' obligation, so any such choice is left to the caller, which can read the section,
    ''' obligation, TipoTransporte and other properties set below. Names such as Calle, Cantidad,
    ''' IDOrigen, NumRegIdTrib and PermSCT appear under several sections. A caller locating one
    ''' descriptor must therefore match on the section as well as the field name. Within each
    ''' section here, every field name appears once.
    ''' </summary>
    Public Function GetCamposCartaPorte() As List(Of EntityObjects.CLS_Field_Info)

        ' The list is created inside the method, so two calls never share a list or a descriptor
        ' object. A caller may sort, remove or edit entries without affecting what the next call
        ' returns. Nothing is cached, so every call rebuilds every descriptor from scratch.
        Dim CamposCartaPorte As New List(Of EntityObjects.CLS_Field_Info)
        ' Campo is one reusable reference, not one object. Each entry begins with Campo = New
        ' CLS_Field_Info(...), so every Add appends a distinct instance. If that New were dropped
        ' for a new entry, the property assignments would overwrite the descriptor already added
        ' to the list, because the list holds the same reference.
        Dim Campo As EntityObjects.CLS_Field_Info


        '''''''''''''''''''''''''''''''''''
        '''' SECCION : CartaPorte
        '''''''''''''''''''''''''''''''''''

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.CARTAPORTE, "Version", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        ' Description holds only the label shown to people. The identifier is the field name
        ' passed to the constructor, here Version, which is spelled without accents while labels
        ' keep them. Version and TranspInternac are the two OBLIGATORIO entries of the CARTAPORTE
        ' section, and neither gets a lookup book, a pattern or a transport type.
        Campo.Description = "Versión"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.CARTAPORTE, "TranspInternac", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        ' TranspInternac is followed by the two CONDICIONAL entries EntradaSalidaMerc and
        ' ViaEntradaSalida. The descriptors record only each field's own obligation level, not
        ' which value of one field makes another required.
        Campo.Description = "Transporte Internacional"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.CARTAPORTE, "EntradaSalidaMerc", General.CLS_Enumeradores.eTipoObligacion.CONDICIONAL)
        ' No lookup book, pattern or transport type is set for this entry, so those properties
        ' keep whatever initial values the CLS_Field_Info constructor leaves them.
        Campo.Description = "Entrada/Salida"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.CARTAPORTE, "ViaEntradaSalida", General.CLS_Enumeradores.eTipoObligacion.CONDICIONAL)
        Campo.Description = "Vía Entrada/Salida"
        ' ViaEntradaSalida draws its values from the c_CveTransporte book, keyed by the CLAVE
        ' column. The same book and key are reused for CvesTransporte in CANTIDAD_TRANSPORTA and
        ' CveTransporte in FIGURA_TRANSPORTE. A change to that book's name or key column has to be
        ' made in all three entries.
        Campo.HelpBookName = "c_CveTransporte"
        Campo.HelpKeyFieldName = "CLAVE"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.CARTAPORTE, "TotalDistRec", General.CLS_Enumeradores.eTipoObligacion.CONDICIONAL)
        Campo.Description = "Total Distancia Recorrida"
        ' TotalDistRec is the first entry given transport types: AUTOTRANSPORTE_FEDERAL and
        ' TRANSPORTE_FERROVIARIO, the same pair used by DistanciaRecorrida in UBICACION.
        ' TipoTransporte is a collection, and each Add appends one type, so a field may hold
        ' several. Nothing here prevents adding the same type twice.
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.AUTOTRANSPORTE_FEDERAL)
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_FERROVIARIO)
        CamposCartaPorte.Add(Campo)


        '''''''''''''''''''''''''''''''''''
        '''' SECCION : Ubicacion
        '''''''''''''''''''''''''''''''''''

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.UBICACION, "TipoEstacion", General.CLS_Enumeradores.eTipoObligacion.CONDICIONAL)
        ' UBICACION has just two entries. TipoEstacion comes from c_TipoEstacion by CLAVE and is
        ' tied to maritime, air and rail transport. The station fields NumEstacion and
        ' NombreEstacion in both ORIGEN and DESTINO use those same three types. A change to which
        ' transports use stations therefore has to be mirrored in five entries.
        Campo.Description = "Tipo Estación"
        Campo.HelpBookName = "c_TipoEstacion"
        Campo.HelpKeyFieldName = "CLAVE"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_MARITIMO)
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_AEREO)
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_FERROVIARIO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.UBICACION, "DistanciaRecorrida", General.CLS_Enumeradores.eTipoObligacion.CONDICIONAL)
        ' DistanciaRecorrida repeats the AUTOTRANSPORTE_FEDERAL and TRANSPORTE_FERROVIARIO pair of
        ' TotalDistRec. Both are CONDICIONAL and neither carries a pattern, so no numeric format
        ' is expressed by these descriptors.
        Campo.Description = "Distancia Recorrida"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.AUTOTRANSPORTE_FEDERAL)
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_FERROVIARIO)
        CamposCartaPorte.Add(Campo)


        '''''''''''''''''''''''''''''''''''
        '''' SECCION : Origen
        '''''''''''''''''''''''''''''''''''

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.ORIGEN, "IDOrigen", General.CLS_Enumeradores.eTipoObligacion.CONDICIONAL)
        ' IDOrigen is looked up in eUbicaciones by its IDUbicacion column and must fit OR followed
        ' by exactly six digits. For example, OR000123 fits, while OR12345 (five digits) and
        ' or000123 (lower case) do not. The pattern contains no ^ or $ anchors of its own, so how
        ' strictly surrounding text is rejected depends on how the pattern is applied.
        Campo.Description = "ID Origen"
        Campo.HelpBookName = "eUbicaciones"
        Campo.HelpKeyFieldName = "IDUbicacion"
        Campo.Pattern = "OR[0-9]{6}"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.ORIGEN, "RFCRemitente", General.CLS_Enumeradores.eTipoObligacion.CONDICIONAL)
        ' RFCRemitente has neither a pattern nor a lookup book. By contrast, the RFC entries of
        ' the operator, owner, lessee and notified parties further down each point at their own
        ' e-prefixed book keyed by RFC.
        Campo.Description = "RFC Remitente"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.ORIGEN, "NombreRemitente", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        Campo.Description = "Nombre Remitente"
        ' The pattern [^|]{1,254} accepts 1 to 254 characters of any kind except the vertical bar.
        ' A 10-character name fits; an empty string and a 255-character name do not. This
        ' pipe-excluding shape, with different bounds, is used for most free-text fields in this
        ' method, and the bound is the only length limit these descriptors carry.
        Campo.Pattern = "[^|]{1,254}"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.ORIGEN, "NumRegIdTrib", General.CLS_Enumeradores.eTipoObligacion.CONDICIONAL)
        Campo.Description = "Núm. Reg. Id Trib."
        ' NumRegIdTrib needs 6 to 40 non-pipe characters, so a 5-character value falls short. The
        ' same name and bounds appear in DESTINO. The party blocks and the air section use
        ' suffixed names such as NumRegIdTribOperador and NumRegIdTribTranspor, with the same 6 to
        ' 40 range.
        Campo.Pattern = "[^|]{6,40}"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.ORIGEN, "ResidenciaFiscal", General.CLS_Enumeradores.eTipoObligacion.CONDICIONAL)
        Campo.Description = "Residencia Fiscal"
        ' ResidenciaFiscal uses the CFDIPais book keyed by Clave. Every country-type field here
        ' uses that book and key, including Pais in each address block, NacionalidadEmbarc and all
        ' ResidenciaFiscal variants. The key is spelled Clave for the CFDI and CCE books but CLAVE
        ' for the c_ books, so it must be copied as written.
        Campo.HelpBookName = "CFDIPais"
        Campo.HelpKeyFieldName = "Clave"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.ORIGEN, "NumEstacion", General.CLS_Enumeradores.eTipoObligacion.CONDICIONAL)
        Campo.Description = "Núm. Estación"
        ' NumEstacion takes its values from c_Estaciones by CLAVE. Like the other station fields,
        ' it is given maritime, air and rail types, and AUTOTRANSPORTE_FEDERAL is not among them.
        Campo.HelpBookName = "c_Estaciones"
        Campo.HelpKeyFieldName = "CLAVE"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_MARITIMO)
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_AEREO)
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_FERROVIARIO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.ORIGEN, "NombreEstacion", General.CLS_Enumeradores.eTipoObligacion.CONDICIONAL)
        ' In this entry the transport types are added before Description is set, the reverse of
        ' the DESTINO copy. All of the assignments still happen before the Add, so the appended
        ' descriptor is configured the same way in both copies.
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_MARITIMO)
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_AEREO)
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_FERROVIARIO)
        Campo.Description = "Nombre Estación"
        ' NombreEstacion accepts 1 to 50 non-pipe characters. The same 1 to 50 bound is used by
        ' NumPermisoSCT and NombreEmbarc, so a 51-character value fits none of them.
        Campo.Pattern = "[^|]{1,50}"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.ORIGEN, "NavegacionTrafico", General.CLS_Enumeradores.eTipoObligacion.CONDICIONAL)
        ' NavegacionTrafico is tied to TRANSPORTE_MARITIMO alone and has no pattern or book. Its
        ' DESTINO counterpart carries the same single type.
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_MARITIMO)
        Campo.Description = "Navegación Tráfico"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.ORIGEN, "FechaHoraSalida", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        ' FechaHoraSalida is the only OBLIGATORIO entry of ORIGEN. No pattern is attached, so this
        ' descriptor records no format for the date and time value.
        Campo.Description = "Fecha/Hora Salida"
        CamposCartaPorte.Add(Campo)

        '''''''''''''''''''''''''''''''''''
        '''' SECCION : Destino
        '''''''''''''''''''''''''''''''''''

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.DESTINO, "IDDestino", General.CLS_Enumeradores.eTipoObligacion.CONDICIONAL)
        ' IDDestino mirrors IDOrigen with the prefix DE: DE000456 fits, while OR000456 does not.
        ' Both identifiers share the eUbicaciones book and the IDUbicacion key. One book therefore
        ' supplies both origin and destination identifiers, and only the two-letter prefix in the
        ' pattern tells them apart.
        Campo.Description = "ID Destino"
        Campo.HelpBookName = "eUbicaciones"
        Campo.HelpKeyFieldName = "IDUbicacion"
        Campo.Pattern = "DE[0-9]{6}"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.DESTINO, "RFCDestinatario", General.CLS_Enumeradores.eTipoObligacion.CONDICIONAL)
        ' Like RFCRemitente, RFCDestinatario is CONDICIONAL with no pattern or lookup book.
        Campo.Description = "RFC Destinatario"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.DESTINO, "NombreDestinatario", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        Campo.Description = "Nombre Destinatario"
        ' NombreDestinatario follows the same 1 to 254 non-pipe rule as NombreRemitente. It is the
        ' only OPCIONAL entry in DESTINO; every other DESTINO entry is CONDICIONAL except the
        ' OBLIGATORIO arrival date.
        Campo.Pattern = "[^|]{1,254}"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.DESTINO, "NumRegIdTrib", General.CLS_Enumeradores.eTipoObligacion.CONDICIONAL)
        Campo.Description = "Núm. Reg. Id Trib."
        ' NumRegIdTrib shares its field name with the ORIGEN entry. A lookup has to include the
        ' DESTINO section to reach this one, although both carry the same 6 to 40 bound.
        Campo.Pattern = "[^|]{6,40}"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.DESTINO, "ResidenciaFiscal", General.CLS_Enumeradores.eTipoObligacion.CONDICIONAL)
        Campo.Description = "Residencia Fiscal"
        ' This entry matches the ORIGEN ResidenciaFiscal in book, key and obligation. Editing only
        ' one of the two would leave origin and destination described differently.
        Campo.HelpBookName = "CFDIPais"
        Campo.HelpKeyFieldName = "Clave"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.DESTINO, "NumEstacion", General.CLS_Enumeradores.eTipoObligacion.CONDICIONAL)
        Campo.Description = "Núm. Estación"
        ' NumEstacion here is a copy of the ORIGEN NumEstacion apart from the section value passed
        ' to the constructor, including the same book, key and three transport types.
        Campo.HelpBookName = "c_Estaciones"
        Campo.HelpKeyFieldName = "CLAVE"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_MARITIMO)
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_AEREO)
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_FERROVIARIO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.DESTINO, "NombreEstacion", General.CLS_Enumeradores.eTipoObligacion.CONDICIONAL)
        ' Here Description and Pattern are set before the transport types. The resulting
        ' descriptor holds the same values as the ORIGEN NombreEstacion.
        Campo.Description = "Nombre Estación"
        Campo.Pattern = "[^|]{1,50}"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_MARITIMO)
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_AEREO)
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_FERROVIARIO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.DESTINO, "NavegacionTrafico", General.CLS_Enumeradores.eTipoObligacion.CONDICIONAL)
        ' As in ORIGEN, NavegacionTrafico is limited to maritime transport and has no book or
        ' pattern.
        Campo.Description = "Navegación Tráfico"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_MARITIMO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.DESTINO, "FechaHoraProgLlegada", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        ' The field name is FechaHoraProgLlegada, while the label reads Fecha/Hora Llegada. Code
        ' that finds descriptors must use the field name, not the label. This is the only
        ' OBLIGATORIO entry of DESTINO.
        Campo.Description = "Fecha/Hora Llegada"
        CamposCartaPorte.Add(Campo)

        '''''''''''''''''''''''''''''''''''
        '''' SECCION : Ubicacion-Domicilio
        '''''''''''''''''''''''''''''''''''

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.UBICACION_DOMICILIO, "Calle", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        ' This ten-entry address block is repeated for OPERADOR_DOMICILIO, PROPIETARIO_DOMICILIO,
        ' ARRENDATARIO_DOMICILIO and NOTIFICADO_DOMICILIO, with the same field names, books, keys,
        ' patterns and obligation levels. The five copies differ in the section value and label
        ' text only. In each copy, Calle, Estado, Pais and CodigoPostal are OBLIGATORIO and the
        ' other six are OPCIONAL. None of the address entries adds a transport type.
        Campo.Description = "Calle"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.UBICACION_DOMICILIO, "NumeroExterior", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        ' NumeroExterior and NumeroInterior carry no pattern or book, so these descriptors set no
        ' length bound for them, unlike Estado with its 1 to 30.
        Campo.Description = "Número Exterior"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.UBICACION_DOMICILIO, "NumeroInterior", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        Campo.Description = "Número Interior"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.UBICACION_DOMICILIO, "Colonia", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        ' Colonia, Localidad and Municipio each point to their own c_ book. Each uses an
        ' upper-case column named after the book (COLONIA, LOCALIDAD, MUNICIPIO) as its key,
        ' rather than CLAVE. The key string must match the column in the named book exactly.
        Campo.Description = "Colonia"
        Campo.HelpBookName = "c_Colonia"
        Campo.HelpKeyFieldName = "COLONIA"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.UBICACION_DOMICILIO, "Localidad", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        ' Localidad is looked up in c_Localidad by the LOCALIDAD column and is OPCIONAL in every
        ' address copy.
        Campo.Description = "Localidad"
        Campo.HelpBookName = "c_Localidad"
        Campo.HelpKeyFieldName = "LOCALIDAD"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.UBICACION_DOMICILIO, "Referencia", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        ' Referencia is free text with no pattern and no book.
        Campo.Description = "Referencia"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.UBICACION_DOMICILIO, "Municipio", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        ' Municipio is looked up in c_Municipio by the MUNICIPIO column, following the same naming
        ' as Colonia and Localidad.
        Campo.Description = "Municipio"
        Campo.HelpBookName = "c_Municipio"
        Campo.HelpKeyFieldName = "MUNICIPIO"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.UBICACION_DOMICILIO, "Estado", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        ' Estado is the only address field with both a lookup book (CCEEstado keyed by Clave) and
        ' a pattern. The pattern accepts 1 to 30 non-pipe characters, so a 31-character entry does
        ' not fit it.
        Campo.Description = "Estado"
        Campo.HelpBookName = "CCEEstado"
        Campo.HelpKeyFieldName = "Clave"
        Campo.Pattern = "[^|]{1,30}"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.UBICACION_DOMICILIO, "Pais", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        ' Pais uses the shared CFDIPais book and Clave key, the same as every fiscal-residence and
        ' nationality field in this method.
        Campo.Description = "País"
        Campo.HelpBookName = "CFDIPais"
        Campo.HelpKeyFieldName = "Clave"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.UBICACION_DOMICILIO, "CodigoPostal", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        Campo.Description = "Código Postal"
        ' The two assignments share one line through the colon statement separator, which has the
        ' same effect as two separate lines. The key CodigoPostal is spelled the same as the field
        ' name, unlike the Clave and CLAVE keys used elsewhere.
        Campo.HelpBookName = "CFDICodigoPostal" : Campo.HelpKeyFieldName = "CodigoPostal"
        CamposCartaPorte.Add(Campo)


        '''''''''''''''''''''''''''''''''''
        '''' SECCION : Mercancias
        '''''''''''''''''''''''''''''''''''

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.MERCANCIAS, "PesoBrutoTotal", General.CLS_Enumeradores.eTipoObligacion.CONDICIONAL)
        ' The MERCANCIAS totals are tied to different transports. Gross weight and its unit go
        ' with air and rail, net weight with maritime and rail, and CargoPorTasacion with air
        ' alone. NumTotalMercancias has no transport types and is OBLIGATORIO.
        Campo.Description = "Peso Bruto Total"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_AEREO)
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_FERROVIARIO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.MERCANCIAS, "UnidadPeso", General.CLS_Enumeradores.eTipoObligacion.CONDICIONAL)
        Campo.Description = "Unidad Peso"
        ' UnidadPeso uses c_ClaveUnidadPeso by CLAVE. The DETALLE_MERCANCIA entry of the same name
        ' uses the same book and key, but it is OBLIGATORIO and tied to maritime transport only.
        Campo.HelpBookName = "c_ClaveUnidadPeso"
        Campo.HelpKeyFieldName = "CLAVE"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_AEREO)
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_FERROVIARIO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.MERCANCIAS, "PesoNetoTotal", General.CLS_Enumeradores.eTipoObligacion.CONDICIONAL)
        ' PesoNetoTotal is CONDICIONAL for maritime and rail, and it has no pattern.
        Campo.Description = "Peso Neto Total"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_MARITIMO)
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_FERROVIARIO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.MERCANCIAS, "NumTotalMercancias", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        ' NumTotalMercancias is the only OBLIGATORIO entry of MERCANCIAS and carries no pattern,
        ' book or transport type.
        Campo.Description = "Núm. Total Mercancías"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.MERCANCIAS, "CargoPorTasacion", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        ' CargoPorTasacion is OPCIONAL and tied only to TRANSPORTE_AEREO.
        Campo.Description = "Cargo Por Tasación"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_AEREO)
        CamposCartaPorte.Add(Campo)

        '''''''''''''''''''''''''''''''''''
        '''' SECCION : Mercancia
        '''''''''''''''''''''''''''''''''''

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.MERCANCIA, "BienesTransp", General.CLS_Enumeradores.eTipoObligacion.CONDICIONAL)
        ' Each MERCANCIA entry describes one transported item. BienesTransp is CONDICIONAL, looked
        ' up in c_ClaveProdServCP by CLAVE, and has no transport types.
        Campo.Description = "Bienes Transportados"
        Campo.HelpBookName = "c_ClaveProdServCP"
        Campo.HelpKeyFieldName = "CLAVE"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.MERCANCIA, "ClaveSTCC", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        ' ClaveSTCC is OPCIONAL, comes from c_ClaveProdSTCC by CLAVE, and is the only MERCANCIA
        ' entry tied to rail transport.
        Campo.Description = "Clave STCC"
        Campo.HelpBookName = "c_ClaveProdSTCC"
        Campo.HelpKeyFieldName = "CLAVE"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_FERROVIARIO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.MERCANCIA, "Descripcion", General.CLS_Enumeradores.eTipoObligacion.CONDICIONAL)
        ' Descripcion allows the widest text in this method: 1 to 1000 non-pipe characters.
        Campo.Description = "Descripción"
        Campo.Pattern = "[^|]{1,1000}"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.MERCANCIA, "Cantidad", General.CLS_Enumeradores.eTipoObligacion.CONDICIONAL)
        ' Cantidad here belongs to MERCANCIA and is CONDICIONAL. A separate OBLIGATORIO Cantidad
        ' exists in CANTIDAD_TRANSPORTA, so only the section value tells the two apart.
        Campo.Description = "Cantidad"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.MERCANCIA, "ClaveUnidad", General.CLS_Enumeradores.eTipoObligacion.CONDICIONAL)
        ' ClaveUnidad is looked up in CFDIClaveUnidad by Clave. The neighbouring Unidad entry is
        ' OPCIONAL free text of 1 to 20 non-pipe characters.
        Campo.Description = "Clave Unidad"
        Campo.HelpBookName = "CFDIClaveUnidad"
        Campo.HelpKeyFieldName = "Clave"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.MERCANCIA, "Unidad", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        Campo.Description = "Unidad"
        Campo.Pattern = "[^|]{1,20}"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.MERCANCIA, "Dimensiones", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        ' The top-level vertical bar splits this pattern into two alternatives: three two-digit
        ' groups separated by slashes and followed by cm, or the same followed by plg. So
        ' 30/40/50cm and 05/10/99plg fit. 30/40/5cm, 30x40x50cm and 30/40/50CM do not, because
        ' each group is exactly two digits and the suffixes are lower case. Each [/]{1} matches
        ' one literal slash.
        Campo.Description = "Dimensiones"
        Campo.Pattern = "[0-9]{2}[/]{1}[0-9]{2}[/]{1}[0-9]{2}cm|[0-9]{2}[/]{1}[0-9]{2}[/]{1}[0-9]{2}plg"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_AEREO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.MERCANCIA, "MaterialPeligroso", General.CLS_Enumeradores.eTipoObligacion.CONDICIONAL)
        ' MaterialPeligroso and CveMaterialPeligroso are both CONDICIONAL with no transport types.
        ' Only CveMaterialPeligroso has a lookup book, c_MaterialPeligroso by CLAVE.
        Campo.Description = "Material Peligroso"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.MERCANCIA, "CveMaterialPeligroso", General.CLS_Enumeradores.eTipoObligacion.CONDICIONAL)
        Campo.Description = "Clave Material Peligroso"
        Campo.HelpBookName = "c_MaterialPeligroso"
        Campo.HelpKeyFieldName = "CLAVE"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.MERCANCIA, "Embalaje", General.CLS_Enumeradores.eTipoObligacion.CONDICIONAL)
        ' Embalaje draws from c_TipoEmbalaje by CLAVE and, like the hazardous-material fields, has
        ' no transport types.
        Campo.Description = "Embalaje"
        Campo.HelpBookName = "c_TipoEmbalaje"
        Campo.HelpKeyFieldName = "CLAVE"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.MERCANCIA, "DescripEmbalaje", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        Campo.Description = "Descripcioón Embalaje"
        ' DescripEmbalaje is OPCIONAL free text of 1 to 100 non-pipe characters, the same bound as
        ' NombreAgenteNaviero.
        Campo.Pattern = "[^|]{1,100}"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.MERCANCIA, "PesoEnKg", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        ' PesoEnKg is the only OBLIGATORIO entry of MERCANCIA, and no transport type is added to
        ' it.
        Campo.Description = "Peso (Kg)"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.MERCANCIA, "ValorMercancia", General.CLS_Enumeradores.eTipoObligacion.CONDICIONAL)
        ' ValorMercancia and Moneda are both CONDICIONAL and tied to TRANSPORTE_AEREO only. Moneda
        ' draws from CFDIMoneda by Clave.
        Campo.Description = "Valor Mercancía"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_AEREO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.MERCANCIA, "Moneda", General.CLS_Enumeradores.eTipoObligacion.CONDICIONAL)
        Campo.Description = "Moneda"
        Campo.HelpBookName = "CFDIMoneda"
        Campo.HelpKeyFieldName = "Clave"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_AEREO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.MERCANCIA, "FraccionArancelaria", General.CLS_Enumeradores.eTipoObligacion.CONDICIONAL)
        ' The key column FraccionArancelaria matches the field name, in the CCEFraccionArancelaria
        ' book.
        Campo.Description = "Fraccion Arancelaria"
        Campo.HelpBookName = "CCEFraccionArancelaria"
        Campo.HelpKeyFieldName = "FraccionArancelaria"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.MERCANCIA, "UUIDComercioExt", General.CLS_Enumeradores.eTipoObligacion.CONDICIONAL)
        Campo.Description = "UUID Comercio Ext."
        ' The pattern is the usual 8-4-4-4-12 hexadecimal layout of a UUID, with letters in either
        ' case. For example, 1F2E3D4C-0000-4abc-9DEF-0123456789ab fits. A value wrapped in braces,
        ' or missing a hyphen, does not.
        Campo.Pattern = "[a-f0-9A-F]{8}-[a-f0-9A-F]{4}-[a-f0-9A-F]{4}-[a-f0-9A-F]{4}-[a-f0-9A-F]{12}"
        CamposCartaPorte.Add(Campo)

        ''''''''''''''''''''''''''''''''''''''
        '''' SECCION : CantidadTransporta
        ''''''''''''''''''''''''''''''''''''''

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.CANTIDAD_TRANSPORTA, "Cantidad", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        ' Cantidad, IDOrigen and IDDestino are all OBLIGATORIO here, unlike their CONDICIONAL
        ' namesakes in MERCANCIA, ORIGEN and DESTINO.
        Campo.Description = "Cantidad"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.CANTIDAD_TRANSPORTA, "IDOrigen", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        Campo.Description = "ID Origen"
        ' IDOrigen here uses the same OR-plus-six-digits rule as the ORIGEN entry but has no
        ' lookup book. Only the shape of the value is described here.
        Campo.Pattern = "OR[0-9]{6}"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.CANTIDAD_TRANSPORTA, "IDDestino", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        Campo.Description = "ID Destino"
        ' IDDestino here has the same DE-plus-six-digits rule and, like IDOrigen in this section,
        ' no lookup book.
        Campo.Pattern = "DE[0-9]{6}"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.CANTIDAD_TRANSPORTA, "CvesTransporte", General.CLS_Enumeradores.eTipoObligacion.CONDICIONAL)
        ' CvesTransporte is CONDICIONAL and tied to maritime, air and rail transport. It shares
        ' c_CveTransporte by CLAVE with ViaEntradaSalida and CveTransporte.
        Campo.Description = "Cves Transporte"
        Campo.HelpBookName = "c_CveTransporte"
        Campo.HelpKeyFieldName = "CLAVE"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_MARITIMO)
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_AEREO)
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_FERROVIARIO)
        CamposCartaPorte.Add(Campo)

        '''''''''''''''''''''''''''''''''''''''''''''
        '''' SECCION : DetallesMercancia
        '''''''''''''''''''''''''''''''''''''''''''''

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.DETALLE_MERCANCIA, "UnidadPeso", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        ' Every DETALLE_MERCANCIA entry is tied only to TRANSPORTE_MARITIMO. UnidadPeso and the
        ' three weights are OBLIGATORIO; NumPiezas is OPCIONAL.
        Campo.Description = "Unidad Peso"
        Campo.HelpBookName = "c_ClaveUnidadPeso"
        Campo.HelpKeyFieldName = "CLAVE"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_MARITIMO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.DETALLE_MERCANCIA, "PesoBruto", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        ' None of the gross, net and tare weights has a pattern. These descriptors also express no
        ' relation among the three values.
        Campo.Description = "Peso Bruto"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_MARITIMO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.DETALLE_MERCANCIA, "PesoNeto", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        Campo.Description = "Peso Neto"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_MARITIMO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.DETALLE_MERCANCIA, "PesoTara", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        Campo.Description = "Peso Tara"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_MARITIMO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.DETALLE_MERCANCIA, "NumPiezas", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        ' NumPiezas is the only OPCIONAL entry of DETALLE_MERCANCIA and has no pattern.
        Campo.Description = "Núm. Piezas"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_MARITIMO)
        CamposCartaPorte.Add(Campo)

        '''''''''''''''''''''''''''''''''''''''''''''
        '''' SECCION : AutotransporteFederal
        '''''''''''''''''''''''''''''''''''''''''''''

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.AUTOTRANSPORTE_FEDERAL, "PermSCT", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        ' All four entries of this section are OBLIGATORIO and tied to AUTOTRANSPORTE_FEDERAL
        ' alone. PermSCT and NumPermisoSCT recur in TRANSPORTE_MARITIMO (both OPCIONAL) and
        ' TRANSPORTE_AEREO (both OBLIGATORIO). Each time they use c_TipoPermiso by CLAVE and the 1
        ' to 50 pattern.
        Campo.Description = "Permiso SCT"
        Campo.HelpBookName = "c_TipoPermiso"
        Campo.HelpKeyFieldName = "CLAVE"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.AUTOTRANSPORTE_FEDERAL)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.AUTOTRANSPORTE_FEDERAL, "NumPermisoSCT", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        ' NumPermisoSCT accepts 1 to 50 non-pipe characters, the same as its maritime and air
        ' copies.
        Campo.Description = "Núm. Permiso SCT"
        Campo.Pattern = "[^|]{1,50}"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.AUTOTRANSPORTE_FEDERAL)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.AUTOTRANSPORTE_FEDERAL, "NombreAseg", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        ' NombreAseg needs 3 to 50 non-pipe characters, so a two-letter name does not fit.
        ' NumPolizaSeguro below needs 3 to 30. Both are OBLIGATORIO only in this section; the
        ' maritime, air and rail copies mark them OPCIONAL with the same bounds.
        Campo.Description = "Nombre Aseguradora"
        Campo.Pattern = "[^|]{3,50}"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.AUTOTRANSPORTE_FEDERAL)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.AUTOTRANSPORTE_FEDERAL, "NumPolizaSeguro", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        Campo.Description = "Núm. Póliza Seguro"
        Campo.Pattern = "[^|]{3,30}"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.AUTOTRANSPORTE_FEDERAL)
        CamposCartaPorte.Add(Campo)

        '''''''''''''''''''''''''''''''''''''''''''''
        '''' SECCION : IdentificacionVehicular
        '''''''''''''''''''''''''''''''''''''''''''''

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.IDENTIFICACION_VEHICULAR, "ConfigVehicular", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        ' ConfigVehicular comes from c_ConfigAutoTransporte by CLAVE. Like every entry of
        ' IDENTIFICACION_VEHICULAR and REMOLQUE, it is OBLIGATORIO and tied to
        ' AUTOTRANSPORTE_FEDERAL alone.
        Campo.Description = "Configuración Vehicular"
        Campo.HelpBookName = "c_ConfigAutoTransporte"
        Campo.HelpKeyFieldName = "CLAVE"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.AUTOTRANSPORTE_FEDERAL)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.IDENTIFICACION_VEHICULAR, "PlacaVM", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        Campo.Description = "Placa VM"
        Campo.Pattern = "[^(?!.*\s)-]{6,7}"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.AUTOTRANSPORTE_FEDERAL)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.IDENTIFICACION_VEHICULAR, "AnioModeloVM", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        ' The pattern accepts four-digit years from 1900 to 2099: 1998 and 2021 fit, while 1899
        ' and 21 do not. It does not compare against the current year. AnioEmbarcacion in
        ' TRANSPORTE_MARITIMO uses the identical pattern string.
        Campo.Description = "Año Modelo VM"
        Campo.Pattern = "(19[0-9]{2}|20[0-9]{2})"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.AUTOTRANSPORTE_FEDERAL)
        CamposCartaPorte.Add(Campo)

        '''''''''''''''''''''''''''''''''''''''''''''
        '''' SECCION : Remolque
        '''''''''''''''''''''''''''''''''''''''''''''

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.REMOLQUE, "SubTipoRem", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        ' SubTipoRem is drawn from c_SubTipoRem by CLAVE. The trailer Placa that follows uses the
        ' same pattern string as PlacaVM, so changing one without the other makes vehicle and
        ' trailer plates follow different rules.
        Campo.Description = "Sub Tipo Remolque"
        Campo.HelpBookName = "c_SubTipoRem"
        Campo.HelpKeyFieldName = "CLAVE"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.AUTOTRANSPORTE_FEDERAL)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.REMOLQUE, "Placa", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        Campo.Description = "Placa"
        Campo.Pattern = "[^(?!.*\s)-]{6,7}"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.AUTOTRANSPORTE_FEDERAL)
        CamposCartaPorte.Add(Campo)

        '''''''''''''''''''''''''''''''''''''''''''''
        '''' SECCION : TransporteMaritimo
        '''''''''''''''''''''''''''''''''''''''''''''

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.TRANSPORTE_MARITIMO, "PermSCT", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        ' Every maritime entry is tied to TRANSPORTE_MARITIMO alone. The permit, insurance, year,
        ' name, dimensions, shipping line, voyage and bill numbers are OPCIONAL. The vessel type,
        ' matricula, OMI number, nationality, gross tonnage units, cargo type, ITC certificate,
        ' agent name and agent authorization are OBLIGATORIO.
        Campo.Description = "Permiso SCT"
        Campo.HelpBookName = "c_TipoPermiso"
        Campo.HelpKeyFieldName = "CLAVE"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_MARITIMO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.TRANSPORTE_MARITIMO, "NumPermisoSCT", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        Campo.Description = "Núm. Permiso SCT"
        Campo.Pattern = "[^|]{1,50}"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_MARITIMO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.TRANSPORTE_MARITIMO, "NombreAseg", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        ' The maritime NombreAseg and NumPolizaSeguro keep the 3 to 50 and 3 to 30 bounds of the
        ' federal road entries, but as OPCIONAL.
        Campo.Description = "Nombre Aseguradora"
        Campo.Pattern = "[^|]{3,50}"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_MARITIMO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.TRANSPORTE_MARITIMO, "NumPolizaSeguro", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        Campo.Description = "Núm. Póliza Seguro"
        Campo.Pattern = "[^|]{3,30}"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_MARITIMO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.TRANSPORTE_MARITIMO, "TipoEmbarcacion", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        ' TipoEmbarcacion comes from c_ConfigMaritima by CLAVE.
        Campo.Description = "Tipo Embarcación"
        Campo.HelpBookName = "c_ConfigMaritima"
        Campo.HelpKeyFieldName = "CLAVE"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_MARITIMO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.TRANSPORTE_MARITIMO, "Matricula", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        ' Matricula needs 7 to 30 non-pipe characters, so a six-character value does not fit. The
        ' container matricula below uses 11 to 15 and the rail car 6 to 15, so the three
        ' registration fields are not interchangeable.
        Campo.Description = "Matrícula"
        Campo.Pattern = "[^|]{7,30}"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_MARITIMO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.TRANSPORTE_MARITIMO, "NumeroOMI", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        ' The value must contain the letters IMO followed by exactly seven digits. IMO9876543
        ' fits; IMO123456, with six digits, does not.
        Campo.Description = "Número OMI"
        Campo.Pattern = "IMO[0-9]{7}"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_MARITIMO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.TRANSPORTE_MARITIMO, "AnioEmbarcacion", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        ' AnioEmbarcacion uses the same 1900 to 2099 year pattern as AnioModeloVM but is OPCIONAL.
        Campo.Description = "Año Embarcación"
        Campo.Pattern = "(19[0-9]{2}|20[0-9]{2})"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_MARITIMO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.TRANSPORTE_MARITIMO, "NombreEmbarc", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        Campo.Description = "Nombre Embarcación"
        Campo.Pattern = "[^|]{1,50}"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_MARITIMO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.TRANSPORTE_MARITIMO, "NacionalidadEmbarc", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        ' NacionalidadEmbarc is OBLIGATORIO and uses the shared CFDIPais book and Clave key.
        Campo.Description = "Nacionalidad Embarcación"
        Campo.HelpBookName = "CFDIPais"
        Campo.HelpKeyFieldName = "Clave"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_MARITIMO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.TRANSPORTE_MARITIMO, "UnidadesDeArqBruto", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        ' UnidadesDeArqBruto is OBLIGATORIO with no pattern or book.
        Campo.Description = "Unidades de Arqueo Bruto"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_MARITIMO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.TRANSPORTE_MARITIMO, "TipoCarga", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        Campo.Description = "Tipo Carga"
        ' TipoCarga comes from c_ClaveTipoCarga by CLAVE.
        Campo.HelpBookName = "c_ClaveTipoCarga"
        Campo.HelpKeyFieldName = "CLAVE"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_MARITIMO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.TRANSPORTE_MARITIMO, "NumCertITC", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        ' NumCertITC needs 3 to 20 non-pipe characters.
        Campo.Description = "Núm. Certificado ITC"
        Campo.Pattern = "[^|]{3,20}"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_MARITIMO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.TRANSPORTE_MARITIMO, "Eslora", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        ' Eslora, Manga and Calado are OPCIONAL, with no pattern or book.
        Campo.Description = "Eslora"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_MARITIMO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.TRANSPORTE_MARITIMO, "Manga", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        Campo.Description = "Manga"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_MARITIMO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.TRANSPORTE_MARITIMO, "Calado", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        Campo.Description = "Calado"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_MARITIMO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.TRANSPORTE_MARITIMO, "LineaNaviera", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        ' LineaNaviera accepts 3 to 50 non-pipe characters, the same bounds as NombreAseg.
        Campo.Description = "Línea Naviera"
        Campo.Pattern = "[^|]{3,50}"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_MARITIMO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.TRANSPORTE_MARITIMO, "NombreAgenteNaviero", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        ' NombreAgenteNaviero accepts 1 to 100 non-pipe characters.
        Campo.Description = "Nombre Agente Naviero"
        Campo.Pattern = "[^|]{1,100}"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_MARITIMO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.TRANSPORTE_MARITIMO, "NumAutorizacionNaviero", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        Campo.Description = "Núm. Autorización Naviero"
        ' The key column here is NUMERO_AUTORIZACION rather than CLAVE, the only c_ book in this
        ' method keyed that way.
        Campo.HelpBookName = "c_NumAutorizacionNaviero"
        Campo.HelpKeyFieldName = "NUMERO_AUTORIZACION"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_MARITIMO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.TRANSPORTE_MARITIMO, "NumViaje", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        ' NumViaje and NumConocEmbarc both accept 1 to 30 non-pipe characters and are OPCIONAL.
        Campo.Description = "Núm. Viaje"
        Campo.Pattern = "[^|]{1,30}"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_MARITIMO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.TRANSPORTE_MARITIMO, "NumConocEmbarc", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        Campo.Description = "Núm. Conoc. Embarcación"
        Campo.Pattern = "[^|]{1,30}"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_MARITIMO)
        CamposCartaPorte.Add(Campo)

        '''''''''''''''''''''''''''''''''''''''''''''
        '''' SECCION : ContenedorMaritimo
        '''''''''''''''''''''''''''''''''''''''''''''

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.CONTENEDOR_MARITIMO, "MatriculaContenedor", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        ' MatriculaContenedor needs 11 to 15 non-pipe characters, so a 10-character code does not
        ' fit. This maritime container section uses the c_ContenedorMaritimo book, which is
        ' distinct from c_Contenedor in the rail CONTENEDOR section further down.
        Campo.Description = "Matrícula Contenedor"
        Campo.Pattern = "[^|]{11,15}"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_MARITIMO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.CONTENEDOR_MARITIMO, "TipoContenedor", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        Campo.Description = "Tipo Contenedor"
        Campo.HelpBookName = "c_ContenedorMaritimo"
        Campo.HelpKeyFieldName = "CLAVE"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_MARITIMO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.CONTENEDOR_MARITIMO, "NumPrecinto", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        ' NumPrecinto is OPCIONAL and needs 5 to 20 non-pipe characters.
        Campo.Description = "Núm. Precinto"
        Campo.Pattern = "[^|]{5,20}"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_MARITIMO)
        CamposCartaPorte.Add(Campo)

        '''''''''''''''''''''''''''''''''''''''''''''
        '''' SECCION : TransporteAereo
        '''''''''''''''''''''''''''''''''''''''''''''

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.TRANSPORTE_AEREO, "PermSCT", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        ' Every air entry is tied to TRANSPORTE_AEREO alone. PermSCT, NumPermisoSCT,
        ' MatriculaAeronave, NumeroGuia and CodigoTransportista are OBLIGATORIO. The other
        ' entries, including the carrier and shipper identification that follows, are OPCIONAL or
        ' CONDICIONAL.
        Campo.Description = "Permiso SCT"
        Campo.HelpBookName = "c_TipoPermiso"
        Campo.HelpKeyFieldName = "CLAVE"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_AEREO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.TRANSPORTE_AEREO, "NumPermisoSCT", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        Campo.Description = "Núm Permiso SCT"
        Campo.Pattern = "[^|]{1,50}"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_AEREO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.TRANSPORTE_AEREO, "MatriculaAeronave", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        Campo.Description = "Matrícula Aeronave"
        ' Each of the 5 to 10 characters must be an upper-case letter, a digit or a hyphen. XA-ABC
        ' (six characters) fits. xa-abc (lower case) and XA (two characters) do not.
        Campo.Pattern = "([A-Z]|[0-9]|-){5,10}"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_AEREO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.TRANSPORTE_AEREO, "NombreAseg", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        Campo.Description = "Nombre Aseguradora"
        Campo.Pattern = "[^|]{3,50}"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_AEREO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.TRANSPORTE_AEREO, "NumPolizaSeguro", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        Campo.Description = "Núm. Póliza Seguro"
        Campo.Pattern = "[^|]{3,30}"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_AEREO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.TRANSPORTE_AEREO, "NumeroGuia", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        ' NumeroGuia needs 12 to 15 non-pipe characters.
        Campo.Description = "Numero Guía"
        Campo.Pattern = "[^|]{12,15}"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_AEREO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.TRANSPORTE_AEREO, "LugarContrato", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        ' LugarContrato is OPCIONAL with no pattern or book.
        Campo.Description = "Lugar Contrato"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_AEREO)
        CamposCartaPorte.Add(Campo)

        ' The constructor call continues onto the next line, using Visual Basic's implicit line
        ' continuation after a comma. The same form is used for RFCEmbarcador and
        ' NumRegIdTribArrendatario.
        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.TRANSPORTE_AEREO,
                                                 "RFCTransportista", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        ' The three assignments share one line through the colon separator. RFCTransportista is
        ' looked up in a book named Transportista by its RFC column.
        Campo.Description = "RFC Transportista" : Campo.HelpBookName = "Transportista" : Campo.HelpKeyFieldName = "RFC"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_AEREO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.TRANSPORTE_AEREO, "CodigoTransportista", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        Campo.Description = "Código Transportista"
        ' CodigoTransportista is OBLIGATORIO and comes from c_CodigoTransporteAereo by CLAVE.
        Campo.HelpBookName = "c_CodigoTransporteAereo" : Campo.HelpKeyFieldName = "CLAVE"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_AEREO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.TRANSPORTE_AEREO, "NumRegIdTribTranspor", General.CLS_Enumeradores.eTipoObligacion.CONDICIONAL)
        ' NumRegIdTribTranspor keeps the 6 to 40 bound used by every tax registration field in
        ' this method.
        Campo.Description = "Núm. Reg. Id Trib. Transp." : Campo.Pattern = "[^|]{6,40}"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_AEREO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.TRANSPORTE_AEREO, "ResidenciaFiscalTranspor", General.CLS_Enumeradores.eTipoObligacion.CONDICIONAL)
        ' ResidenciaFiscalTranspor uses the shared CFDIPais book and Clave key, like every
        ' fiscal-residence field.
        Campo.Description = "Residencia Fiscal Transp." : Campo.HelpBookName = "CFDIPais" : Campo.HelpKeyFieldName = "Clave"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_AEREO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.TRANSPORTE_AEREO, "NombreTransportista", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        ' NombreTransportista is OPCIONAL free text of 1 to 254 non-pipe characters.
        Campo.Description = "Nombre Transportista"
        Campo.Pattern = "[^|]{1,254}"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_AEREO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.TRANSPORTE_AEREO,
                                                 "RFCEmbarcador", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        ' The shipper entries mirror the carrier ones: the RFC comes from a book named Embarcador
        ' by RFC, and the tax number, residence and name follow below with the same bounds.
        Campo.Description = "RFC Embarcador" : Campo.HelpBookName = "Embarcador" : Campo.HelpKeyFieldName = "RFC"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_AEREO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.TRANSPORTE_AEREO, "NumRegIdTribEmbarc", General.CLS_Enumeradores.eTipoObligacion.CONDICIONAL)
        ' NumRegIdTribEmbarc keeps the 6 to 40 bound of NumRegIdTribTranspor.
        Campo.Description = "Núm. Reg. Id Trib. Embarc." : Campo.Pattern = "[^|]{6,40}"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_AEREO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.TRANSPORTE_AEREO, "ResidenciaFiscalEmbarc", General.CLS_Enumeradores.eTipoObligacion.CONDICIONAL)
        ' ResidenciaFiscalEmbarc is CONDICIONAL and uses the shared CFDIPais book and Clave key.
        Campo.Description = "Residencia Fiscal Embarc." : Campo.HelpBookName = "CFDIPais" : Campo.HelpKeyFieldName = "Clave"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_AEREO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.TRANSPORTE_AEREO, "NombreEmbarcador", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        ' NombreEmbarcador is OPCIONAL with the 1 to 254 name bound.
        Campo.Description = "Nombre Embarcador"
        Campo.Pattern = "[^|]{1,254}"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_AEREO)
        CamposCartaPorte.Add(Campo)

        '''''''''''''''''''''''''''''''''''''''''''''''''
        '''' SECCION : TransporteFerroviario
        '''''''''''''''''''''''''''''''''''''''''''''''''

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.TRANSPORTE_FERROVIARIO, "TipoDeServicio", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        ' Every rail entry, including DERECHOS_DE_PASO, CARRO and the rail CONTENEDOR, is tied to
        ' TRANSPORTE_FERROVIARIO alone. TipoDeServicio is OBLIGATORIO and comes from
        ' c_TipoDeServicio by CLAVE.
        Campo.Description = "Tipo de Servicio"
        Campo.HelpBookName = "c_TipoDeServicio"
        Campo.HelpKeyFieldName = "CLAVE"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_FERROVIARIO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.TRANSPORTE_FERROVIARIO, "NombreAseg", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        ' Insurance name and policy are OPCIONAL here, with the same 3 to 50 and 3 to 30 bounds as
        ' the other transport sections.
        Campo.Description = "Nombre Aseguradora"
        Campo.Pattern = "[^|]{3,50}"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_FERROVIARIO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.TRANSPORTE_FERROVIARIO, "NumPolizaSeguro", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        Campo.Description = "Núm. Póliza Seguro"
        Campo.Pattern = "[^|]{3,30}"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_FERROVIARIO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.TRANSPORTE_FERROVIARIO, "Concesionario", General.CLS_Enumeradores.eTipoObligacion.CONDICIONAL)
        ' Concesionario is CONDICIONAL with no pattern or book.
        Campo.Description = "Concesionario"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_FERROVIARIO)
        CamposCartaPorte.Add(Campo)

        '''''''''''''''''''''''''''''''''''''''''''''''''
        '''' SECCION : DerechosDePaso
        '''''''''''''''''''''''''''''''''''''''''''''''''

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.DERECHOS_DE_PASO, "TipoDerechoDePaso", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        ' Both right-of-way entries are OBLIGATORIO. TipoDerechoDePaso comes from c_DerechosDePaso
        ' by CLAVE.
        Campo.Description = "Tipo Derecho de Paso"
        Campo.HelpBookName = "c_DerechosDePaso"
        Campo.HelpKeyFieldName = "CLAVE"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_FERROVIARIO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.DERECHOS_DE_PASO, "KilometrajePagado", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        ' KilometrajePagado has no pattern, so these descriptors set no numeric format for it.
        Campo.Description = "Kilometraje Pagado"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_FERROVIARIO)
        CamposCartaPorte.Add(Campo)


        '''''''''''''''''''''''''''''''''''''''''''''
        '''' SECCION : Carro
        '''''''''''''''''''''''''''''''''''''''''''''

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.CARRO, "TipoCarro", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        ' All four rail-car entries are OBLIGATORIO. TipoCarro comes from c_TipoCarro by CLAVE.
        Campo.Description = "Tipo Carro"
        Campo.HelpBookName = "c_TipoCarro"
        Campo.HelpKeyFieldName = "CLAVE"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_FERROVIARIO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.CARRO, "MatriculaCarro", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        ' MatriculaCarro needs 6 to 15 non-pipe characters. Its label Matrícula matches the
        ' maritime Matricula label, so only the field name and section tell them apart.
        Campo.Description = "Matrícula"
        Campo.Pattern = "[^|]{6,15}"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_FERROVIARIO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.CARRO, "GuiaCarro", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        ' GuiaCarro accepts 1 to 15 non-pipe characters.
        Campo.Description = "Guía"
        Campo.Pattern = "[^|]{1,15}"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_FERROVIARIO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.CARRO, "ToneladasNetasCarro", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        ' ToneladasNetasCarro is OBLIGATORIO with no pattern.
        Campo.Description = "ToneladasNetas"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_FERROVIARIO)
        CamposCartaPorte.Add(Campo)

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '''''''' SECCION : Contenedor
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.CONTENEDOR, "TipoContenedor", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        ' The rail container type comes from c_Contenedor by CLAVE, not from c_ContenedorMaritimo.
        Campo.Description = "Tipo Contenedor"
        Campo.HelpBookName = "c_Contenedor"
        Campo.HelpKeyFieldName = "CLAVE"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_FERROVIARIO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.CONTENEDOR, "PesoContenedorVacio", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        ' PesoContenedorVacio and PesoNetoMercancia are OBLIGATORIO with no pattern.
        Campo.Description = "Peso Contenedor Vacío"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_FERROVIARIO)
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.CONTENEDOR, "PesoNetoMercancia", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        Campo.Description = "Peso Neto Mercancía"
        Campo.TipoTransporte.Add(General.CLS_Enumeradores.eTipoTransporte.TRANSPORTE_FERROVIARIO)
        CamposCartaPorte.Add(Campo)


        ''''''''''''''''''''''''''''''''''''''''''
        ' SECCION : CARTA PORTE. FIGURA_TRANSPORTE...............
        ''''''''''''''''''''''''''''''''''''''''''

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.FIGURA_TRANSPORTE, "CveTransporte", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        ' CveTransporte is OBLIGATORIO, has no transport types, and uses c_CveTransporte by CLAVE.
        Campo.Description = "Clave Transporte"
        Campo.HelpBookName = "c_CveTransporte"
        Campo.HelpKeyFieldName = "CLAVE"
        CamposCartaPorte.Add(Campo)


        ''''''''''''''''''''''''''''''''''''''''''
        ' SECCION : FIGURA_TRANSPORTE:  OPERADOR.........................
        ''''''''''''''''''''''''''''''''''''''''''

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.OPERADOR, "RFCOperador", General.CLS_Enumeradores.eTipoObligacion.CONDICIONAL)
        ' The operator, owner, lessee and notified-party blocks share one shape. Each has a
        ' CONDICIONAL RFC looked up in that party's own e-prefixed book by RFC, and an OPCIONAL
        ' name of 1 to 254 characters. Each also has a CONDICIONAL tax number (6 to 40) and fiscal
        ' residence (CFDIPais). The operator alone adds NumLicencia. The field names carry a party
        ' suffix, so unlike the address fields they stay distinct across blocks.
        Campo.Description = "RFC"
        Campo.HelpBookName = "eOperadores"
        Campo.HelpKeyFieldName = "RFC"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.OPERADOR, "NumLicencia", General.CLS_Enumeradores.eTipoObligacion.CONDICIONAL)
        Campo.Description = "Núm. Licencia"
        ' NumLicencia needs 6 to 16 non-pipe characters.
        Campo.Pattern = "[^|]{6,16}"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.OPERADOR, "NombreOperador", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        ' NombreOperador uses the shared 1 to 254 name bound, with the short label Nombre.
        Campo.Description = "Nombre"
        Campo.Pattern = "[^|]{1,254}"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.OPERADOR, "NumRegIdTribOperador", General.CLS_Enumeradores.eTipoObligacion.CONDICIONAL)
        ' NumRegIdTribOperador uses the same 6 to 40 bound as the other tax registration fields.
        Campo.Description = "Núm. Reg. Id Trib."
        Campo.Pattern = "[^|]{6,40}"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.OPERADOR, "ResidenciaFiscalOperador", General.CLS_Enumeradores.eTipoObligacion.CONDICIONAL)
        ' ResidenciaFiscalOperador uses the shared CFDIPais book and Clave key.
        Campo.Description = "Residencia Fiscal"
        Campo.HelpBookName = "CFDIPais"
        Campo.HelpKeyFieldName = "Clave"
        CamposCartaPorte.Add(Campo)


        ''''''''''''''''''''''''''''''''''''''''''
        ' SECCION : CARTA PORTE. FIGURA_TRANSPORTE.DOMICILIO
        ''''''''''''''''''''''''''''''''''''''''''

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.OPERADOR_DOMICILIO, "Calle", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        ' This is the second copy of the address block, now under OPERADOR_DOMICILIO. When an
        ' address rule changes, it has to be kept in step with UBICACION_DOMICILIO and the later
        ' copies.
        Campo.Description = "Calle"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.OPERADOR_DOMICILIO, "NumeroExterior", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        Campo.Description = "Número Exterior"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.OPERADOR_DOMICILIO, "NumeroInterior", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        Campo.Description = "Número Interior"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.OPERADOR_DOMICILIO, "Colonia", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        Campo.Description = "Colonia"
        Campo.HelpBookName = "c_Colonia"
        Campo.HelpKeyFieldName = "COLONIA"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.OPERADOR_DOMICILIO, "Localidad", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        Campo.Description = "Localidad"
        Campo.HelpBookName = "c_Localidad"
        Campo.HelpKeyFieldName = "LOCALIDAD"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.OPERADOR_DOMICILIO, "Referencia", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        Campo.Description = "Referencia"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.OPERADOR_DOMICILIO, "Municipio", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        Campo.Description = "Municipio"
        Campo.HelpBookName = "c_Municipio"
        Campo.HelpKeyFieldName = "MUNICIPIO"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.OPERADOR_DOMICILIO, "Estado", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        Campo.Description = "Estado"
        Campo.HelpBookName = "CCEEstado"
        Campo.HelpKeyFieldName = "Clave"
        ' Estado keeps the 1 to 30 bound and the CCEEstado book here too.
        Campo.Pattern = "[^|]{1,30}"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.OPERADOR_DOMICILIO, "Pais", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        Campo.Description = "País"
        Campo.HelpBookName = "CFDIPais"
        Campo.HelpKeyFieldName = "Clave"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.OPERADOR_DOMICILIO, "CodigoPostal", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        Campo.Description = "Código Postal"
        ' The two properties are set on one line with the colon separator, with the same effect as
        ' the UBICACION_DOMICILIO copy.
        Campo.HelpBookName = "CFDICodigoPostal" : Campo.HelpKeyFieldName = "CodigoPostal"
        CamposCartaPorte.Add(Campo)


        ''''''''''''''''''''''''''''''''''''''''''
        ' SECCION : CARTA PORTE. FIGURA_TRANSPORTE. PROPIETARIO..................
        ''''''''''''''''''''''''''''''''''''''''''

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.PROPIETARIO, "RFCPropietario", General.CLS_Enumeradores.eTipoObligacion.CONDICIONAL)
        ' RFCPropietario is CONDICIONAL and looked up in ePropietarios by RFC.
        Campo.Description = "RFC"
        Campo.HelpBookName = "ePropietarios"
        Campo.HelpKeyFieldName = "RFC"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.PROPIETARIO, "NombrePropietario", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        Campo.Description = "Nombre"
        ' NombrePropietario is OPCIONAL with the shared 1 to 254 name bound.
        Campo.Pattern = "[^|]{1,254}"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.PROPIETARIO, "NumRegIdTribPropietario", General.CLS_Enumeradores.eTipoObligacion.CONDICIONAL)
        Campo.Description = "Núm. Reg. Id Trib."
        ' NumRegIdTribPropietario uses the same 6 to 40 bound as the other tax registration
        ' fields.
        Campo.Pattern = "[^|]{6,40}"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.PROPIETARIO, "ResidenciaFiscalPropietario", General.CLS_Enumeradores.eTipoObligacion.CONDICIONAL)
        Campo.Description = "Residencia Fiscal"
        ' ResidenciaFiscalPropietario uses the shared CFDIPais book and Clave key.
        Campo.HelpBookName = "CFDIPais"
        Campo.HelpKeyFieldName = "Clave"
        CamposCartaPorte.Add(Campo)


        ''''''''''''''''''''''''''''''''''''''''''
        ' SECCION : CARTA PORTE. FIGURA_TRANSPORTE. PROPIETARIO. DOMICILIO
        ''''''''''''''''''''''''''''''''''''''''''

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.PROPIETARIO_DOMICILIO, "Calle", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        ' This is the third copy of the address block, under PROPIETARIO_DOMICILIO, with the same
        ' field names and rules as the others.
        Campo.Description = "Calle"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.PROPIETARIO_DOMICILIO, "NumeroExterior", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        Campo.Description = "Número Exterior"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.PROPIETARIO_DOMICILIO, "NumeroInterior", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        Campo.Description = "Número Interior"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.PROPIETARIO_DOMICILIO, "Colonia", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        Campo.Description = "Colonia"
        Campo.HelpBookName = "c_Colonia"
        Campo.HelpKeyFieldName = "COLONIA"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.PROPIETARIO_DOMICILIO, "Localidad", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        Campo.Description = "Localidad"
        Campo.HelpBookName = "c_Localidad"
        Campo.HelpKeyFieldName = "LOCALIDAD"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.PROPIETARIO_DOMICILIO, "Referencia", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        Campo.Description = "Referencia"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.PROPIETARIO_DOMICILIO, "Municipio", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        Campo.Description = "Municipio"
        Campo.HelpBookName = "c_Municipio"
        Campo.HelpKeyFieldName = "MUNICIPIO"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.PROPIETARIO_DOMICILIO, "Estado", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        Campo.Description = "Estado"
        Campo.HelpBookName = "CCEEstado"
        Campo.HelpKeyFieldName = "Clave"
        ' Estado keeps the 1 to 30 bound and the CCEEstado book in this copy as well.
        Campo.Pattern = "[^|]{1,30}"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.PROPIETARIO_DOMICILIO, "Pais", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        Campo.Description = "País"
        Campo.HelpBookName = "CFDIPais"
        Campo.HelpKeyFieldName = "Clave"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.PROPIETARIO_DOMICILIO, "CodigoPostal", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        Campo.Description = "Código Postal"
        ' Here the book and key are set on separate lines rather than joined by a colon. The
        ' resulting descriptor is the same as in the other copies.
        Campo.HelpBookName = "CFDICodigoPostal"
        Campo.HelpKeyFieldName = "CodigoPostal"
        CamposCartaPorte.Add(Campo)


        ''''''''''''''''''''''''''''''''''''''''''
        ' SECCION : CARTA PORTE. FIGURA_TRANSPORTE. ARRENDATARIO ......................
        ''''''''''''''''''''''''''''''''''''''''''

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.ARRENDATARIO, "RFCArrendatario", General.CLS_Enumeradores.eTipoObligacion.CONDICIONAL)
        ' For the lessee, each entry's properties are joined on one line with colons.
        ' RFCArrendatario is looked up in eArrendatarios by RFC.
        Campo.Description = "RFC" : Campo.HelpBookName = "eArrendatarios" : Campo.HelpKeyFieldName = "RFC"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.ARRENDATARIO, "NombreArrendatario", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        ' NombreArrendatario is OPCIONAL with the shared 1 to 254 name bound.
        Campo.Description = "Nombre" : Campo.Pattern = "[^|]{1,254}"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.ARRENDATARIO,
                                                 "NumRegIdTribArrendatario", General.CLS_Enumeradores.eTipoObligacion.CONDICIONAL)
        ' NumRegIdTribArrendatario keeps the 6 to 40 bound.
        Campo.Description = "Núm. Reg. Id Trib." : Campo.Pattern = "[^|]{6,40}"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.ARRENDATARIO, "ResidenciaFiscalArrendatario", General.CLS_Enumeradores.eTipoObligacion.CONDICIONAL)
        ' ResidenciaFiscalArrendatario uses the shared CFDIPais book and Clave key.
        Campo.Description = "Residencia Fiscal" : Campo.HelpBookName = "CFDIPais" : Campo.HelpKeyFieldName = "Clave"
        CamposCartaPorte.Add(Campo)


        ''''''''''''''''''''''''''''''''''''''''''
        ' SECCION : CARTA PORTE. FIGURA_TRANSPORTE. ARRENDATARIO. DOMICILIO
        ''''''''''''''''''''''''''''''''''''''''''

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.ARRENDATARIO_DOMICILIO, "Calle", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        ' This is the fourth copy of the address block, under ARRENDATARIO_DOMICILIO.
        Campo.Description = "Calle"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.ARRENDATARIO_DOMICILIO, "NumeroExterior", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        Campo.Description = "Número Exterior"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.ARRENDATARIO_DOMICILIO, "NumeroInterior", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        Campo.Description = "Número Interior"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.ARRENDATARIO_DOMICILIO, "Colonia", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        Campo.Description = "Colonia"
        Campo.HelpBookName = "c_Colonia"
        Campo.HelpKeyFieldName = "COLONIA"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.ARRENDATARIO_DOMICILIO, "Localidad", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        Campo.Description = "Localidad"
        Campo.HelpBookName = "c_Localidad"
        Campo.HelpKeyFieldName = "LOCALIDAD"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.ARRENDATARIO_DOMICILIO, "Referencia", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        Campo.Description = "Referencia"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.ARRENDATARIO_DOMICILIO, "Municipio", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        Campo.Description = "Municipio"
        Campo.HelpBookName = "c_Municipio"
        Campo.HelpKeyFieldName = "MUNICIPIO"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.ARRENDATARIO_DOMICILIO, "Estado", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        Campo.Description = "Estado"
        Campo.HelpBookName = "CCEEstado"
        Campo.HelpKeyFieldName = "Clave"
        ' Estado keeps the 1 to 30 bound and the CCEEstado book in this copy as well.
        Campo.Pattern = "[^|]{1,30}"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.ARRENDATARIO_DOMICILIO, "Pais", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        Campo.Description = "País"
        Campo.HelpBookName = "CFDIPais"
        Campo.HelpKeyFieldName = "Clave"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.ARRENDATARIO_DOMICILIO, "CodigoPostal", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        Campo.Description = "Código Postal"
        ' The postal-code book and key are set on one line, as in the operator copy.
        Campo.HelpBookName = "CFDICodigoPostal" : Campo.HelpKeyFieldName = "CodigoPostal"
        CamposCartaPorte.Add(Campo)


        ''''''''''''''''''''''''''''''''''''''''''
        ' SECCION : CARTA PORTE. FIGURA_TRANSPORTE. NOTIFICADO. ......................
        ''''''''''''''''''''''''''''''''''''''''''

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.NOTIFICADO, "RFCNotificado", General.CLS_Enumeradores.eTipoObligacion.CONDICIONAL)
        ' RFCNotificado is CONDICIONAL and looked up in eNotificados by RFC.
        Campo.Description = "RFC" : Campo.HelpBookName = "eNotificados" : Campo.HelpKeyFieldName = "RFC"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.NOTIFICADO, "NombreNotificado", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        ' NombreNotificado is OPCIONAL with the shared 1 to 254 name bound.
        Campo.Description = "Nombre" : Campo.Pattern = "[^|]{1,254}"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.NOTIFICADO, "NumRegIdTribNotificado", General.CLS_Enumeradores.eTipoObligacion.CONDICIONAL)
        ' NumRegIdTribNotificado keeps the 6 to 40 bound.
        Campo.Description = "Núm. Reg. Id Trib." : Campo.Pattern = "[^|]{6,40}"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.NOTIFICADO, "ResidenciaFiscalNotificado", General.CLS_Enumeradores.eTipoObligacion.CONDICIONAL)
        ' ResidenciaFiscalNotificado uses the shared CFDIPais book and Clave key.
        Campo.Description = "Residencia Fiscal" : Campo.HelpBookName = "CFDIPais" : Campo.HelpKeyFieldName = "Clave"
        CamposCartaPorte.Add(Campo)

        ' SECCION : CARTA PORTE. FIGURA_TRANSPORTE. NOTIFICADO.DOMICILIO
        ''''''''''''''''''''''''''''''''''''''''''

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.NOTIFICADO_DOMICILIO, "Calle", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        ' This is the fifth and last copy of the address block, under NOTIFICADO_DOMICILIO.
        Campo.Description = "Calle"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.NOTIFICADO_DOMICILIO, "NumeroExterior", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        Campo.Description = "Número Exterior"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.NOTIFICADO_DOMICILIO, "NumeroInterior", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        Campo.Description = "Número Interior"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.NOTIFICADO_DOMICILIO, "Colonia", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        Campo.Description = "Colonia"
        Campo.HelpBookName = "c_Colonia"
        Campo.HelpKeyFieldName = "COLONIA"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.NOTIFICADO_DOMICILIO, "Localidad", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        Campo.Description = "Localidad"
        Campo.HelpBookName = "c_Localidad"
        Campo.HelpKeyFieldName = "LOCALIDAD"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.NOTIFICADO_DOMICILIO, "Referencia", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        Campo.Description = "Referencia"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.NOTIFICADO_DOMICILIO, "Municipio", General.CLS_Enumeradores.eTipoObligacion.OPCIONAL)
        Campo.Description = "Municipio"
        Campo.HelpBookName = "c_Municipio"
        Campo.HelpKeyFieldName = "MUNICIPIO"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.NOTIFICADO_DOMICILIO, "Estado", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        Campo.Description = "Estado"
        Campo.HelpBookName = "CCEEstado"
        Campo.HelpKeyFieldName = "Clave"
        ' Estado keeps the 1 to 30 bound and the CCEEstado book in this final copy.
        Campo.Pattern = "[^|]{1,30}"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.NOTIFICADO_DOMICILIO, "Pais", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        Campo.Description = "Pais"
        Campo.HelpBookName = "CFDIPais"
        Campo.HelpKeyFieldName = "Clave"
        CamposCartaPorte.Add(Campo)

        Campo = New EntityObjects.CLS_Field_Info(General.CLS_Enumeradores.eCartaPorteSeccion.NOTIFICADO_DOMICILIO, "CodigoPostal", General.CLS_Enumeradores.eTipoObligacion.OBLIGATORIO)
        ' CodigoPostal is the last descriptor appended before the list is returned.
        Campo.Description = "Código Postal"
        Campo.HelpBookName = "CFDICodigoPostal"
        Campo.HelpKeyFieldName = "CodigoPostal"
        CamposCartaPorte.Add(Campo)

        ' The list is returned in insertion order, from CARTAPORTE through NOTIFICADO_DOMICILIO.
        ' No section value reappears after its block ends, so each section's entries are
        ' contiguous. The list is never empty, and every element is a freshly created descriptor.
        Return CamposCartaPorte

    End Function

End Class
End Namespace
