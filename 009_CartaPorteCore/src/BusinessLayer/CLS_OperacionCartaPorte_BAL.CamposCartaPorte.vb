' Builds the field catalogue for the Carta Porte structure. Each field becomes one CLS_Field_Info
' that carries its eCartaPorteSeccion, its field name, its obligation level (OBLIGATORIO,
' CONDICIONAL or OPCIONAL) and a display Description. Where the code sets them, an entry also
' carries a lookup book with its key column, a regular-expression Pattern, and the transport modes
' the field applies to. GetCamposCartaPorte takes no input and reads no shared state, so every
' call rebuilds the same list from literals. Sections are appended in a fixed order that follows
' the nesting of the document, from the root node through locations, goods and transport means
' down to the transport figures and their addresses.
Imports CartaPorteCore.BusinessLayer
Imports CartaPorteCore.DataAccessLayer
Imports CartaPorteCore.EntityObjects
Imports CartaPorteCore.General
Imports CartaPorteCore.General.CLS_Enumeradores
Imports CFDLib.Entities.Complementos

Namespace BusinessLayer
   Partial Public Class CLS_OperacionCartaPorte_BAL

#Region "DDL Functions"
#Region "Public Functions"
#Region "Functions"
      ''' <summary>
      ''' Obtiene todos los campos que conforman la estructura de la Carta Porte: obligatoriedad, condiciones para obligatoriedad y descripción.
      ''' </summary>
      Public Function GetCamposCartaPorte() As List(Of CLS_Field_Info)

         ' p is the only result. It is created new on each call, so a caller that sorts, filters
         ' or edits the returned entries cannot affect a later call. Entries are only appended,
         ' never removed or reordered, so the returned order is exactly the order of the p.Add
         ' calls below. Field names repeat across sections (Calle, NumRegIdTrib, PermSCT, Cantidad
         ' and others), so a consumer must use the section together with the name, not the name
         ' alone, to pick out one entry.
         Dim p As List(Of CLS_Field_Info) = New List(Of CLS_Field_Info)()
         ' o is one working variable reused for every entry. Each block points it at a fresh New
         ' CLS_Field_Info, sets that entry's properties and hands it to p.Add. A new field must
         ' follow the same sequence: a property assigned after o is pointed at the next New lands
         ' on the next field instead of the intended one.
         Dim o As CLS_Field_Info

         Dim cp As CartaPorte.CartaPorte = Nothing
         'NODO CartaPorte
         o = New CLS_Field_Info(eCartaPorteSeccion.CARTAPORTE, "Version", eTipoObligacion.OBLIGATORIO)
         ' The root CARTAPORTE section has five entries. Version and TranspInternac are
         ' OBLIGATORIO and have no mode list. EntradaSalidaMerc and ViaEntradaSalida are
         ' CONDICIONAL, but this method records nothing about what triggers the condition beyond
         ' the obligation level itself.
         o.Description = "Versión"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.CARTAPORTE, "TranspInternac", eTipoObligacion.OBLIGATORIO)
         o.Description = "Transporte Internacional"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.CARTAPORTE, "EntradaSalidaMerc", eTipoObligacion.CONDICIONAL)
         o.Description = "Entrada/Salida"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.CARTAPORTE, "ViaEntradaSalida", eTipoObligacion.CONDICIONAL)
         o.Description = "Vía Entrada/Salida"
         ' c_CveTransporte keyed by CLAVE is also the book for CvesTransporte in
         ' CANTIDAD_TRANSPORTA and for CveTransporte in FIGURA_TRANSPORTE. Renaming the book or
         ' its key column here means updating those two entries to match.
         o.HelpBookName = "c_CveTransporte"
         o.HelpKeyFieldName = "CLAVE"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.CARTAPORTE, "TotalDistRec", eTipoObligacion.CONDICIONAL)
         o.Description = "Total Distancia Recorrida"
         ' TotalDistRec is tagged for federal road and rail only. This is the same pair given to
         ' DistanciaRecorrida in the UBICACION section, so the two distance fields share one mode
         ' set.
         o.TipoTransporte.Add(eTipoTransporte.AUTOTRANSPORTE_FEDERAL)
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_FERROVIARIO)
         p.Add(o)

         cp = Nothing

         ' The UBICACION section holds only the two fields that belong to a location as a whole.
         ' Identity, parties, stations and times for each end of the trip sit in ORIGEN and
         ' DESTINO below, and the address sits in UBICACION_DOMICILIO.
         Dim ubc As CartaPorte.CartaPorteUbicacion = Nothing
         'NODO Ubicacion
         o = New CLS_Field_Info(eCartaPorteSeccion.UBICACION, "TipoEstacion", eTipoObligacion.CONDICIONAL)
         o.Description = "Tipo Estación"
         o.HelpBookName = "c_TipoEstacion"
         o.HelpKeyFieldName = "CLAVE"
         ' Station fields (TipoEstacion here, NumEstacion and NombreEstacion in ORIGEN and
         ' DESTINO) get the same three modes: maritime, air and rail. Federal road is the mode
         ' left out of all of them.
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_MARITIMO)
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_AEREO)
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_FERROVIARIO)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.UBICACION, "DistanciaRecorrida", eTipoObligacion.CONDICIONAL)
         o.Description = "Distancia Recorrida"
         o.TipoTransporte.Add(eTipoTransporte.AUTOTRANSPORTE_FEDERAL)
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_FERROVIARIO)
         p.Add(o)

         ubc = Nothing

         'NODO Origen
         Dim his As CartaPorte.CartaPorteUbicacionOrigen = Nothing
         ' IDOrigen is CONDICIONAL. It looks up the eUbicaciones book by its IDUbicacion column
         ' and also carries a format Pattern, so it has both a lookup and a format check.
         o = New CLS_Field_Info(eCartaPorteSeccion.ORIGEN, "IDOrigen", eTipoObligacion.CONDICIONAL)
         o.Description = "ID Origen"
         o.HelpBookName = "eUbicaciones"
         o.HelpKeyFieldName = "IDUbicacion"
         ' Reads as the literal letters OR followed by exactly six digits. For example, "OR000123"
         ' fits, while "OR12345" (five digits) or "DE000123" (wrong prefix) does not. IDOrigen in
         ' CANTIDAD_TRANSPORTA carries the same string, so an origin ID written here also fits
         ' there.
         o.Pattern = "OR[0-9]{6}"
         p.Add(o)
         ' RFCRemitente is CONDICIONAL and, unlike most identifier fields, has no book and no
         ' Pattern, so this entry puts no format on the value.
         o = New CLS_Field_Info(eCartaPorteSeccion.ORIGEN, "RFCRemitente", eTipoObligacion.CONDICIONAL)
         o.Description = "RFC Remitente"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.ORIGEN, "NombreRemitente", eTipoObligacion.OPCIONAL)
         o.Description = "Nombre Remitente"
         ' The pattern means 1 to 254 characters, none of them a pipe. Every Nombre* field in this
         ' method that has a pattern uses this same form. None of the patterns here carries ^ or $
         ' anchors, so whether a whole value must match is decided by the code that applies
         ' Pattern.
         o.Pattern = "[^|]{1,254}"
         p.Add(o)
         ' NumRegIdTrib accepts runs of 6 to 40 non-pipe characters. A 5-character value is too
         ' short to form such a run, and a 40-character one fits. The same name and pattern appear
         ' again in DESTINO, and the same pattern is used by every NumRegIdTrib* variant further
         ' down.
         o = New CLS_Field_Info(eCartaPorteSeccion.ORIGEN, "NumRegIdTrib", eTipoObligacion.CONDICIONAL)
         o.Description = "Núm. Reg. Id Trib."
         o.Pattern = "[^|]{6,40}"
         p.Add(o)
         ' ResidenciaFiscal uses CFDIPais keyed by "Clave". The same book and key serve every
         ' ResidenciaFiscal* field, every address Pais and NacionalidadEmbarc, so all country
         ' values in the catalogue resolve against one book.
         o = New CLS_Field_Info(eCartaPorteSeccion.ORIGEN, "ResidenciaFiscal", eTipoObligacion.CONDICIONAL)
         o.Description = "Residencia Fiscal"
         o.HelpBookName = "CFDIPais"
         o.HelpKeyFieldName = "Clave"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.ORIGEN, "NumEstacion", eTipoObligacion.CONDICIONAL)
         o.Description = "Núm. Estación"
         o.HelpBookName = "c_Estaciones"
         o.HelpKeyFieldName = "CLAVE"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_MARITIMO)
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_AEREO)
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_FERROVIARIO)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.ORIGEN, "NombreEstacion", eTipoObligacion.CONDICIONAL)
         ' In this block TipoTransporte is filled before Description, the reverse of the order in
         ' most other blocks. The order does not matter, because both assignments target the same
         ' new object before it is added to p.
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_MARITIMO)
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_AEREO)
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_FERROVIARIO)
         o.Description = "Nombre Estación"
         o.Pattern = "[^|]{1,50}"
         p.Add(o)
         ' NavegacionTrafico is tagged for maritime transport only and has no book and no pattern,
         ' so only its obligation and mode come from this entry.
         o = New CLS_Field_Info(eCartaPorteSeccion.ORIGEN, "NavegacionTrafico", eTipoObligacion.CONDICIONAL)
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_MARITIMO)
         o.Description = "Navegación Tráfico"
         p.Add(o)
         ' FechaHoraSalida is OBLIGATORIO with no mode list, no book and no Pattern. Any date or
         ' time format check therefore has to come from the consumer, not from this entry.
         o = New CLS_Field_Info(eCartaPorteSeccion.ORIGEN, "FechaHoraSalida", eTipoObligacion.OBLIGATORIO)
         o.Description = "Fecha/Hora Salida"
         p.Add(o)

         his = Nothing


         ' The DESTINO section mirrors ORIGEN entry for entry in the same nine-field shape.
         ' IDDestino replaces IDOrigen, the Destinatario pair replaces the Remitente pair, and
         ' FechaHoraProgLlegada replaces FechaHoraSalida. NumRegIdTrib, ResidenciaFiscal,
         ' NumEstacion, NombreEstacion and NavegacionTrafico appear under the same names and
         ' settings as in ORIGEN.
         Dim hid As CartaPorte.CartaPorteUbicacionDestino = Nothing
         'NODO Destino
         o = New CLS_Field_Info(eCartaPorteSeccion.DESTINO, "IDDestino", eTipoObligacion.CONDICIONAL)
         o.Description = "ID Destino"
         o.HelpBookName = "eUbicaciones"
         o.HelpKeyFieldName = "IDUbicacion"
         ' The pattern is the literal DE plus exactly six digits, for example "DE000045". Because
         ' of the different prefix, an origin ID such as "OR000045" does not fit here, so the two
         ' kinds of location ID are told apart by their first two letters.
         o.Pattern = "DE[0-9]{6}"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.DESTINO, "RFCDestinatario", eTipoObligacion.CONDICIONAL)
         o.Description = "RFC Destinatario"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.DESTINO, "NombreDestinatario", eTipoObligacion.OPCIONAL)
         o.Description = "Nombre Destinatario"
         o.Pattern = "[^|]{1,254}"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.DESTINO, "NumRegIdTrib", eTipoObligacion.CONDICIONAL)
         o.Description = "Núm. Reg. Id Trib."
         o.Pattern = "[^|]{6,40}"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.DESTINO, "ResidenciaFiscal", eTipoObligacion.CONDICIONAL)
         o.Description = "Residencia Fiscal"
         o.HelpBookName = "CFDIPais"
         o.HelpKeyFieldName = "Clave"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.DESTINO, "NumEstacion", eTipoObligacion.CONDICIONAL)
         o.Description = "Núm. Estación"
         o.HelpBookName = "c_Estaciones"
         o.HelpKeyFieldName = "CLAVE"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_MARITIMO)
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_AEREO)
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_FERROVIARIO)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.DESTINO, "NombreEstacion", eTipoObligacion.CONDICIONAL)
         o.Description = "Nombre Estación"
         ' NombreEstacion here sets Pattern before its modes, while ORIGEN does the reverse. The
         ' resulting entry is the same: 1 to 50 non-pipe characters, for maritime, air and rail.
         o.Pattern = "[^|]{1,50}"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_MARITIMO)
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_AEREO)
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_FERROVIARIO)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.DESTINO, "NavegacionTrafico", eTipoObligacion.CONDICIONAL)
         o.Description = "Navegación Tráfico"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_MARITIMO)
         p.Add(o)
         ' FechaHoraProgLlegada is the destination counterpart of FechaHoraSalida: OBLIGATORIO, no
         ' modes and no pattern. Its Description drops the "Prog" part of the field name.
         o = New CLS_Field_Info(eCartaPorteSeccion.DESTINO, "FechaHoraProgLlegada", eTipoObligacion.OBLIGATORIO)
         o.Description = "Fecha/Hora Llegada"
         p.Add(o)

         hid = Nothing
         ' The location address block has ten entries. The same ten field names, obligation
         ' levels, books and patterns are written again for OPERADOR_DOMICILIO,
         ' PROPIETARIO_DOMICILIO, ARRENDATARIO_DOMICILIO and NOTIFICADO_DOMICILIO. Nothing links
         ' the five copies, so a change to one address field has to be repeated in each block to
         ' keep them alike.
         Dim hiub As CartaPorte.CartaPorteUbicacionDomicilio = Nothing

         'NODO Domicilio
         o = New CLS_Field_Info(eCartaPorteSeccion.UBICACION_DOMICILIO, "Calle", eTipoObligacion.OBLIGATORIO)
         ' Within an address, Calle, Estado, Pais and CodigoPostal are OBLIGATORIO, and the
         ' remaining six are OPCIONAL. No address field has a mode list, so addresses carry the
         ' same obligations whatever the transport type.
         o.Description = "Calle"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.UBICACION_DOMICILIO, "NumeroExterior", eTipoObligacion.OPCIONAL)
         o.Description = "Número Exterior"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.UBICACION_DOMICILIO, "NumeroInterior", eTipoObligacion.OPCIONAL)
         o.Description = "Número Interior"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.UBICACION_DOMICILIO, "Colonia", eTipoObligacion.OPCIONAL)
         o.Description = "Colonia"
         ' Colonia, Localidad and Municipio use c_-prefixed books whose key columns are upper-case
         ' words (COLONIA, LOCALIDAD, MUNICIPIO). In contrast, CFDI- and CCE-prefixed books use
         ' mixed-case keys such as "Clave" or "CodigoPostal". The method applies no case
         ' normalization, so the exact spelling given here is what reaches the consumer.
         o.HelpBookName = "c_Colonia"
         o.HelpKeyFieldName = "COLONIA"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.UBICACION_DOMICILIO, "Localidad", eTipoObligacion.OPCIONAL)
         o.Description = "Localidad"
         o.HelpBookName = "c_Localidad"
         o.HelpKeyFieldName = "LOCALIDAD"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.UBICACION_DOMICILIO, "Referencia", eTipoObligacion.OPCIONAL)
         o.Description = "Referencia"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.UBICACION_DOMICILIO, "Municipio", eTipoObligacion.OPCIONAL)
         o.Description = "Municipio"
         o.HelpBookName = "c_Municipio"
         o.HelpKeyFieldName = "MUNICIPIO"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.UBICACION_DOMICILIO, "Estado", eTipoObligacion.OBLIGATORIO)
         o.Description = "Estado"
         o.HelpBookName = "CCEEstado"
         o.HelpKeyFieldName = "Clave"
         ' Estado is the only address field that has both a lookup book (CCEEstado keyed by
         ' "Clave") and a Pattern. The pattern limits the value to 1 to 30 non-pipe characters.
         o.Pattern = "[^|]{1,30}"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.UBICACION_DOMICILIO, "Pais", eTipoObligacion.OBLIGATORIO)
         o.Description = "País"
         o.HelpBookName = "CFDIPais"
         o.HelpKeyFieldName = "Clave"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.UBICACION_DOMICILIO, "CodigoPostal", eTipoObligacion.OBLIGATORIO)
         o.Description = "Código Postal"
         o.HelpBookName = "CFDICodigoPostal"
         o.HelpKeyFieldName = "CodigoPostal"
         p.Add(o)

         hiub = Nothing

         ' The MERCANCIAS section holds totals for the whole shipment in five entries.
         ' PesoBrutoTotal and UnidadPeso are tagged for air and rail, PesoNetoTotal for maritime
         ' and rail, and CargoPorTasacion, which is OPCIONAL, for air. NumTotalMercancias is the
         ' only OBLIGATORIO entry and has no mode restriction.
         Dim him As CartaPorte.CartaPorteMercancias = Nothing
         'NODO Mercancias
         o = New CLS_Field_Info(eCartaPorteSeccion.MERCANCIAS, "PesoBrutoTotal", eTipoObligacion.CONDICIONAL)
         o.Description = "Peso Bruto Total"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_AEREO)
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_FERROVIARIO)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.MERCANCIAS, "UnidadPeso", eTipoObligacion.CONDICIONAL)
         o.Description = "Unidad Peso"
         ' c_ClaveUnidadPeso keyed by CLAVE appears again on DETALLE_MERCANCIA.UnidadPeso. There
         ' the field is OBLIGATORIO and tagged maritime, while here it is CONDICIONAL for air and
         ' rail. The field name is shared, but the section value separates the two entries.
         o.HelpBookName = "c_ClaveUnidadPeso"
         o.HelpKeyFieldName = "CLAVE"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_AEREO)
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_FERROVIARIO)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.MERCANCIAS, "PesoNetoTotal", eTipoObligacion.CONDICIONAL)
         o.Description = "Peso Neto Total"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_MARITIMO)
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_FERROVIARIO)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.MERCANCIAS, "NumTotalMercancias", eTipoObligacion.OBLIGATORIO)
         o.Description = "Núm. Total Mercancías"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.MERCANCIAS, "CargoPorTasacion", eTipoObligacion.OPCIONAL)
         o.Description = "Cargo Por Tasación"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_AEREO)
         p.Add(o)

         him = Nothing

         ' The MERCANCIA section describes one goods line in sixteen entries. Most have no mode
         ' list. Among those with one, ClaveSTCC is tagged rail, and Dimensiones, ValorMercancia
         ' and Moneda are tagged air.
         Dim hime As CartaPorte.CartaPorteMercanciasMercancia = Nothing
         'NODO Mercancia
         o = New CLS_Field_Info(eCartaPorteSeccion.MERCANCIA, "BienesTransp", eTipoObligacion.CONDICIONAL)
         o.Description = "Bienes Transportados"
         o.HelpBookName = "c_ClaveProdServCP"
         o.HelpKeyFieldName = "CLAVE"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.MERCANCIA, "ClaveSTCC", eTipoObligacion.OPCIONAL)
         o.Description = "Clave STCC"
         ' ClaveSTCC draws on its own book, c_ClaveProdSTCC, rather than c_ClaveProdServCP used by
         ' BienesTransp. The two product codes therefore look up different books even though both
         ' are keyed by CLAVE.
         o.HelpBookName = "c_ClaveProdSTCC"
         o.HelpKeyFieldName = "CLAVE"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_FERROVIARIO)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.MERCANCIA, "Descripcion", eTipoObligacion.CONDICIONAL)
         o.Description = "Descripción"
         ' Descripcion has the widest length range in the catalogue: 1 to 1000 non-pipe
         ' characters.
         o.Pattern = "[^|]{1,1000}"
         p.Add(o)
         ' Cantidad is CONDICIONAL here. The entry with the same name in CANTIDAD_TRANSPORTA is
         ' OBLIGATORIO, so looking up "Cantidad" without its section would return whichever entry
         ' the consumer finds first.
         o = New CLS_Field_Info(eCartaPorteSeccion.MERCANCIA, "Cantidad", eTipoObligacion.CONDICIONAL)
         o.Description = "Cantidad"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.MERCANCIA, "ClaveUnidad", eTipoObligacion.CONDICIONAL)
         o.Description = "Clave Unidad"
         ' ClaveUnidad resolves against CFDIClaveUnidad keyed by "Clave". This book is separate
         ' from the c_ClaveUnidadPeso book used for weight units in MERCANCIAS and
         ' DETALLE_MERCANCIA.
         o.HelpBookName = "CFDIClaveUnidad"
         o.HelpKeyFieldName = "Clave"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.MERCANCIA, "Unidad", eTipoObligacion.OPCIONAL)
         o.Description = "Unidad"
         o.Pattern = "[^|]{1,20}"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.MERCANCIA, "Dimensiones", eTipoObligacion.OPCIONAL)
         o.Description = "Dimensiones"
         ' The pattern has two alternatives that differ only in their unit suffix. Each is three
         ' two-digit groups separated by single slashes. For example, "30/40/50cm" fits the first
         ' alternative and "12/08/10plg" fits the second, while "30-40-50cm" fits neither because
         ' a slash is required between groups.
         o.Pattern = "[0-9]{2}[/]{1}[0-9]{2}[/]{1}[0-9]{2}cm|[0-9]{2}[/]{1}[0-9]{2}[/]{1}[0-9]{2}plg"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_AEREO)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.MERCANCIA, "MaterialPeligroso", eTipoObligacion.CONDICIONAL)
         o.Description = "Material Peligroso"
         p.Add(o)
         ' CveMaterialPeligroso and Embalaje are lookup fields (c_MaterialPeligroso and
         ' c_TipoEmbalaje, both keyed by CLAVE). MaterialPeligroso, just above, is CONDICIONAL
         ' with no book or pattern. DescripEmbalaje, below, is the free-text companion limited to
         ' 1 to 100 non-pipe characters.
         o = New CLS_Field_Info(eCartaPorteSeccion.MERCANCIA, "CveMaterialPeligroso", eTipoObligacion.CONDICIONAL)
         o.Description = "Clave Material Peligroso"
         o.HelpBookName = "c_MaterialPeligroso"
         o.HelpKeyFieldName = "CLAVE"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.MERCANCIA, "Embalaje", eTipoObligacion.CONDICIONAL)
         o.Description = "Embalaje"
         o.HelpBookName = "c_TipoEmbalaje"
         o.HelpKeyFieldName = "CLAVE"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.MERCANCIA, "DescripEmbalaje", eTipoObligacion.OPCIONAL)
         o.Description = "Descripcioón Embalaje"
         o.Pattern = "[^|]{1,100}"
         p.Add(o)
         ' PesoEnKg is the only OBLIGATORIO entry in the MERCANCIA section, and it carries no mode
         ' list.
         o = New CLS_Field_Info(eCartaPorteSeccion.MERCANCIA, "PesoEnKg", eTipoObligacion.OBLIGATORIO)
         o.Description = "Peso (Kg)"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.MERCANCIA, "ValorMercancia", eTipoObligacion.CONDICIONAL)
         o.Description = "Valor Mercancía"
         ' ValorMercancia and the Moneda entry after it are both CONDICIONAL and tagged for air
         ' only. Moneda takes its values from CFDIMoneda keyed by "Clave".
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_AEREO)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.MERCANCIA, "Moneda", eTipoObligacion.CONDICIONAL)
         o.Description = "Moneda"
         o.HelpBookName = "CFDIMoneda"
         o.HelpKeyFieldName = "Clave"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_AEREO)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.MERCANCIA, "FraccionArancelaria", eTipoObligacion.CONDICIONAL)
         o.Description = "Fraccion Arancelaria"
         ' FraccionArancelaria uses a key column named after the field itself instead of a generic
         ' Clave. CFDICodigoPostal/CodigoPostal, used for postal codes, follows the same
         ' convention.
         o.HelpBookName = "CCEFraccionArancelaria"
         o.HelpKeyFieldName = "FraccionArancelaria"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.MERCANCIA, "UUIDComercioExt", eTipoObligacion.CONDICIONAL)
         o.Description = "UUID Comercio Ext."
         ' The pattern describes five hexadecimal groups of 8, 4, 4, 4 and 12 characters joined by
         ' hyphens, with upper- or lower-case letters a to f accepted, for example
         ' "0a1b2c3d-4e5f-6a7b-8c9d-0e1f2a3b4c5d". A value with braces or without hyphens does not
         ' have that shape.
         o.Pattern = "[a-f0-9A-F]{8}-[a-f0-9A-F]{4}-[a-f0-9A-F]{4}-[a-f0-9A-F]{4}-[a-f0-9A-F]{12}"
         p.Add(o)

         hime = Nothing

         ' The CANTIDAD_TRANSPORTA section has four entries. Cantidad, IDOrigen and IDDestino are
         ' OBLIGATORIO, with no modes and no book. The two IDs reuse the OR and DE patterns from
         ' the location sections, which is what lets a transported quantity refer back to a
         ' declared origin and destination.
         Dim himec As CartaPorte.CartaPorteMercanciasMercanciaCantidadTransporta = Nothing
         'NODO CantidadTransporta
         o = New CLS_Field_Info(eCartaPorteSeccion.CANTIDAD_TRANSPORTA, "Cantidad", eTipoObligacion.OBLIGATORIO)
         o.Description = "Cantidad"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.CANTIDAD_TRANSPORTA, "IDOrigen", eTipoObligacion.OBLIGATORIO)
         o.Description = "ID Origen"
         o.Pattern = "OR[0-9]{6}"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.CANTIDAD_TRANSPORTA, "IDDestino", eTipoObligacion.OBLIGATORIO)
         o.Description = "ID Destino"
         o.Pattern = "DE[0-9]{6}"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.CANTIDAD_TRANSPORTA, "CvesTransporte", eTipoObligacion.CONDICIONAL)
         o.Description = "Cves Transporte"
         o.HelpBookName = "c_CveTransporte"
         o.HelpKeyFieldName = "CLAVE"
         ' CvesTransporte is tagged maritime, air and rail. It shares its book and key with
         ' ViaEntradaSalida and CveTransporte.
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_MARITIMO)
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_AEREO)
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_FERROVIARIO)
         p.Add(o)

         himec = Nothing

         ' Every one of the five DETALLE_MERCANCIA entries is tagged maritime. UnidadPeso,
         ' PesoBruto, PesoNeto and PesoTara are OBLIGATORIO, and NumPiezas is OPCIONAL. No pattern
         ' and no relation between the three weights is recorded here.
         Dim hider As CartaPorte.CartaPorteMercanciasMercanciaDetalleMercancia = Nothing

         'NODO DetalleMercancia
         o = New CLS_Field_Info(eCartaPorteSeccion.DETALLE_MERCANCIA, "UnidadPeso", eTipoObligacion.OBLIGATORIO)
         o.Description = "Unidad Peso"
         o.HelpBookName = "c_ClaveUnidadPeso"
         o.HelpKeyFieldName = "CLAVE"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_MARITIMO)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.DETALLE_MERCANCIA, "PesoBruto", eTipoObligacion.OBLIGATORIO)
         o.Description = "Peso Bruto"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_MARITIMO)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.DETALLE_MERCANCIA, "PesoNeto", eTipoObligacion.OBLIGATORIO)
         o.Description = "Peso Neto"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_MARITIMO)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.DETALLE_MERCANCIA, "PesoTara", eTipoObligacion.OBLIGATORIO)
         o.Description = "Peso Tara"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_MARITIMO)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.DETALLE_MERCANCIA, "NumPiezas", eTipoObligacion.OPCIONAL)
         o.Description = "Núm. Piezas"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_MARITIMO)
         p.Add(o)

         hider = Nothing

         ' All four AUTOTRANSPORTE_FEDERAL entries are OBLIGATORIO and tagged federal road only.
         ' In TRANSPORTE_MARITIMO, the same four field names appear as OPCIONAL.
         Dim hiaf As CartaPorte.CartaPorteMercanciasAutotransporteFederal = Nothing
         'NODO AutotransporteFederal
         o = New CLS_Field_Info(eCartaPorteSeccion.AUTOTRANSPORTE_FEDERAL, "PermSCT", eTipoObligacion.OBLIGATORIO)
         o.Description = "Permiso SCT"
         o.HelpBookName = "c_TipoPermiso"
         o.HelpKeyFieldName = "CLAVE"
         o.TipoTransporte.Add(eTipoTransporte.AUTOTRANSPORTE_FEDERAL)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.AUTOTRANSPORTE_FEDERAL, "NumPermisoSCT", eTipoObligacion.OBLIGATORIO)
         o.Description = "Núm. Permiso SCT"
         ' The permit and insurance patterns used here (1 to 50 characters for NumPermisoSCT, 3 to
         ' 50 for NombreAseg, 3 to 30 for NumPolizaSeguro, all excluding pipes) are repeated
         ' unchanged in the maritime, air and, for insurance, rail sections.
         o.Pattern = "[^|]{1,50}"
         o.TipoTransporte.Add(eTipoTransporte.AUTOTRANSPORTE_FEDERAL)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.AUTOTRANSPORTE_FEDERAL, "NombreAseg", eTipoObligacion.OBLIGATORIO)
         o.Description = "Nombre Aseguradora"
         o.Pattern = "[^|]{3,50}"
         o.TipoTransporte.Add(eTipoTransporte.AUTOTRANSPORTE_FEDERAL)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.AUTOTRANSPORTE_FEDERAL, "NumPolizaSeguro", eTipoObligacion.OBLIGATORIO)
         o.Description = "Núm. Póliza Seguro"
         o.Pattern = "[^|]{3,30}"
         o.TipoTransporte.Add(eTipoTransporte.AUTOTRANSPORTE_FEDERAL)
         p.Add(o)

         hiaf = Nothing

         ' The three IDENTIFICACION_VEHICULAR entries are OBLIGATORIO and tagged federal road.
         ' ConfigVehicular looks up c_ConfigAutoTransporte keyed by CLAVE.
         Dim hivf As CartaPorte.CartaPorteMercanciasAutotransporteFederalIdentificacionVehicular = Nothing
         'NODO IdentificacionVehicular
         o = New CLS_Field_Info(eCartaPorteSeccion.IDENTIFICACION_VEHICULAR, "ConfigVehicular", eTipoObligacion.OBLIGATORIO)
         o.Description = "Configuración Vehicular"
         o.HelpBookName = "c_ConfigAutoTransporte"
         o.HelpKeyFieldName = "CLAVE"
         o.TipoTransporte.Add(eTipoTransporte.AUTOTRANSPORTE_FEDERAL)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.IDENTIFICACION_VEHICULAR, "PlacaVM", eTipoObligacion.OBLIGATORIO)
         o.Description = "Placa VM"
         o.Pattern = "[^(?!.*\s)-]{6,7}"
         o.TipoTransporte.Add(eTipoTransporte.AUTOTRANSPORTE_FEDERAL)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.IDENTIFICACION_VEHICULAR, "AnioModeloVM", eTipoObligacion.OBLIGATORIO)
         o.Description = "Año Modelo VM"
         ' The year pattern has two alternatives, 19 or 20 followed by two digits, which covers
         ' 1900 through 2099. For example, "2018" fits the second alternative and "1899" fits
         ' neither. AnioEmbarcacion in the maritime section uses the same string.
         o.Pattern = "(19[0-9]{2}|20[0-9]{2})"
         o.TipoTransporte.Add(eTipoTransporte.AUTOTRANSPORTE_FEDERAL)
         p.Add(o)

         hivf = Nothing

         ' The REMOLQUE section has two entries, both OBLIGATORIO and tagged federal road. Placa
         ' uses exactly the same Pattern string as PlacaVM, so vehicle and trailer plates follow
         ' one format.
         Dim hire As CartaPorte.CartaPorteMercanciasAutotransporteFederalRemolque = Nothing
         'NODO Remolque
         o = New CLS_Field_Info(eCartaPorteSeccion.REMOLQUE, "SubTipoRem", eTipoObligacion.OBLIGATORIO)
         o.Description = "Sub Tipo Remolque"
         o.HelpBookName = "c_SubTipoRem"
         o.HelpKeyFieldName = "CLAVE"
         o.TipoTransporte.Add(eTipoTransporte.AUTOTRANSPORTE_FEDERAL)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.REMOLQUE, "Placa", eTipoObligacion.OBLIGATORIO)
         o.Description = "Placa"
         o.Pattern = "[^(?!.*\s)-]{6,7}"
         o.TipoTransporte.Add(eTipoTransporte.AUTOTRANSPORTE_FEDERAL)
         p.Add(o)

         hire = Nothing

         ' The TRANSPORTE_MARITIMO section has twenty-one entries, all tagged maritime only.
         ' PermSCT, NumPermisoSCT, NombreAseg and NumPolizaSeguro are OPCIONAL here, while the
         ' federal road section marks all four OBLIGATORIO and the air section marks only PermSCT
         ' and NumPermisoSCT OBLIGATORIO.
         Dim himm As CartaPorte.CartaPorteMercanciasTransporteMaritimo = Nothing
         'NODO Transporte Maritimo
         o = New CLS_Field_Info(eCartaPorteSeccion.TRANSPORTE_MARITIMO, "PermSCT", eTipoObligacion.OPCIONAL)
         o.Description = "Permiso SCT"
         o.HelpBookName = "c_TipoPermiso"
         o.HelpKeyFieldName = "CLAVE"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_MARITIMO)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.TRANSPORTE_MARITIMO, "NumPermisoSCT", eTipoObligacion.OPCIONAL)
         o.Description = "Núm. Permiso SCT"
         o.Pattern = "[^|]{1,50}"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_MARITIMO)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.TRANSPORTE_MARITIMO, "NombreAseg", eTipoObligacion.OPCIONAL)
         o.Description = "Nombre Aseguradora"
         o.Pattern = "[^|]{3,50}"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_MARITIMO)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.TRANSPORTE_MARITIMO, "NumPolizaSeguro", eTipoObligacion.OPCIONAL)
         o.Description = "Núm. Póliza Seguro"
         o.Pattern = "[^|]{3,30}"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_MARITIMO)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.TRANSPORTE_MARITIMO, "TipoEmbarcacion", eTipoObligacion.OBLIGATORIO)
         o.Description = "Tipo Embarcación"
         o.HelpBookName = "c_ConfigMaritima"
         o.HelpKeyFieldName = "CLAVE"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_MARITIMO)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.TRANSPORTE_MARITIMO, "Matricula", eTipoObligacion.OBLIGATORIO)
         o.Description = "Matrícula"
         ' Matricula accepts 7 to 30 non-pipe characters. Its minimum is higher than most
         ' free-text fields in this method, so a six-character value is too short.
         o.Pattern = "[^|]{7,30}"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_MARITIMO)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.TRANSPORTE_MARITIMO, "NumeroOMI", eTipoObligacion.OBLIGATORIO)
         o.Description = "Número OMI"
         ' The pattern is the literal letters IMO followed by exactly seven digits. For example,
         ' "IMO1234567" fits, while "IMO123456" (six digits) does not.
         o.Pattern = "IMO[0-9]{7}"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_MARITIMO)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.TRANSPORTE_MARITIMO, "AnioEmbarcacion", eTipoObligacion.OPCIONAL)
         o.Description = "Año Embarcación"
         o.Pattern = "(19[0-9]{2}|20[0-9]{2})"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_MARITIMO)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.TRANSPORTE_MARITIMO, "NombreEmbarc", eTipoObligacion.OPCIONAL)
         o.Description = "Nombre Embarcación"
         o.Pattern = "[^|]{1,50}"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_MARITIMO)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.TRANSPORTE_MARITIMO, "NacionalidadEmbarc", eTipoObligacion.OBLIGATORIO)
         o.Description = "Nacionalidad Embarcación"
         o.HelpBookName = "CFDIPais"
         o.HelpKeyFieldName = "Clave"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_MARITIMO)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.TRANSPORTE_MARITIMO, "UnidadesDeArqBruto", eTipoObligacion.OBLIGATORIO)
         ' UnidadesDeArqBruto is OBLIGATORIO but has no pattern. Eslora, Manga and Calado further
         ' down are OPCIONAL with no pattern. Numeric range checks for these measures are not
         ' expressed in the catalogue.
         o.Description = "Unidades de Arqueo Bruto"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_MARITIMO)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.TRANSPORTE_MARITIMO, "TipoCarga", eTipoObligacion.OBLIGATORIO)
         o.Description = "Tipo Carga"
         o.HelpBookName = "c_ClaveTipoCarga"
         o.HelpKeyFieldName = "CLAVE"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_MARITIMO)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.TRANSPORTE_MARITIMO, "NumCertITC", eTipoObligacion.OBLIGATORIO)
         ' NumCertITC is limited to 3 to 20 non-pipe characters, and LineaNaviera below to 3 to
         ' 50.
         o.Description = "Núm. Certificado ITC"
         o.Pattern = "[^|]{3,20}"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_MARITIMO)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.TRANSPORTE_MARITIMO, "Eslora", eTipoObligacion.OPCIONAL)
         o.Description = "Eslora"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_MARITIMO)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.TRANSPORTE_MARITIMO, "Manga", eTipoObligacion.OPCIONAL)
         o.Description = "Manga"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_MARITIMO)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.TRANSPORTE_MARITIMO, "Calado", eTipoObligacion.OPCIONAL)
         o.Description = "Calado"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_MARITIMO)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.TRANSPORTE_MARITIMO, "LineaNaviera", eTipoObligacion.OPCIONAL)
         o.Description = "Línea Naviera"
         o.Pattern = "[^|]{3,50}"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_MARITIMO)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.TRANSPORTE_MARITIMO, "NombreAgenteNaviero", eTipoObligacion.OBLIGATORIO)
         o.Description = "Nombre Agente Naviero"
         o.Pattern = "[^|]{1,100}"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_MARITIMO)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.TRANSPORTE_MARITIMO, "NumAutorizacionNaviero", eTipoObligacion.OBLIGATORIO)
         o.Description = "Núm. Autorización Naviero"
         ' NumAutorizacionNaviero looks up c_NumAutorizacionNaviero by a key column named
         ' NUMERO_AUTORIZACION, spelled exactly as given, rather than by CLAVE.
         o.HelpBookName = "c_NumAutorizacionNaviero"
         o.HelpKeyFieldName = "NUMERO_AUTORIZACION"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_MARITIMO)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.TRANSPORTE_MARITIMO, "NumViaje", eTipoObligacion.OPCIONAL)
         o.Description = "Núm. Viaje"
         o.Pattern = "[^|]{1,30}"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_MARITIMO)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.TRANSPORTE_MARITIMO, "NumConocEmbarc", eTipoObligacion.OPCIONAL)
         o.Description = "Núm. Conoc. Embarcación"
         o.Pattern = "[^|]{1,30}"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_MARITIMO)
         p.Add(o)

         himm = Nothing


         ' The CONTENEDOR_MARITIMO section has three maritime entries. MatriculaContenedor takes
         ' 11 to 15 non-pipe characters and NumPrecinto 5 to 20. TipoContenedor uses
         ' c_ContenedorMaritimo, a different book from c_Contenedor used by the rail CONTENEDOR
         ' section.
         Dim hicm As CartaPorte.CartaPorteMercanciasTransporteMaritimoContenedor = Nothing
         'NODO Contenedor Maritimo
         o = New CLS_Field_Info(eCartaPorteSeccion.CONTENEDOR_MARITIMO, "MatriculaContenedor", eTipoObligacion.OBLIGATORIO)
         o.Description = "Matrícula Contenedor"
         o.Pattern = "[^|]{11,15}"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_MARITIMO)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.CONTENEDOR_MARITIMO, "TipoContenedor", eTipoObligacion.OBLIGATORIO)
         o.Description = "Tipo Contenedor"
         o.HelpBookName = "c_ContenedorMaritimo"
         o.HelpKeyFieldName = "CLAVE"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_MARITIMO)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.CONTENEDOR_MARITIMO, "NumPrecinto", eTipoObligacion.OPCIONAL)
         o.Description = "Núm. Precinto"
         o.Pattern = "[^|]{5,20}"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_MARITIMO)
         p.Add(o)

         hicm = Nothing

         ' The TRANSPORTE_AEREO section has sixteen entries, all tagged air. Besides the aircraft
         ' fields it holds two party groups, the carrier (Transportista) and the shipper
         ' (Embarcador). Each group has an RFC lookup keyed by RFC, a NumRegIdTrib, a
         ' ResidenciaFiscal and a Nombre, and name suffixes keep these entries apart from each
         ' other and from the ORIGEN fields.
         Dim hita As CartaPorte.CartaPorteMercanciasTransporteAereo = Nothing
         'NODO Transporte Aereo
         o = New CLS_Field_Info(eCartaPorteSeccion.TRANSPORTE_AEREO, "PermSCT", eTipoObligacion.OBLIGATORIO)
         o.Description = "Permiso SCT"
         o.HelpBookName = "c_TipoPermiso"
         o.HelpKeyFieldName = "CLAVE"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_AEREO)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.TRANSPORTE_AEREO, "NumPermisoSCT", eTipoObligacion.OBLIGATORIO)
         o.Description = "Núm Permiso SCT"
         o.Pattern = "[^|]{1,50}"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_AEREO)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.TRANSPORTE_AEREO, "MatriculaAeronave", eTipoObligacion.OBLIGATORIO)
         o.Description = "Matrícula Aeronave"
         ' Each of the 5 to 10 characters must be an upper-case letter, a digit or a hyphen. For
         ' example, "XA-ABC" has six such characters and fits, while a lower-case letter is
         ' outside the allowed set.
         o.Pattern = "([A-Z]|[0-9]|-){5,10}"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_AEREO)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.TRANSPORTE_AEREO, "NombreAseg", eTipoObligacion.OPCIONAL)
         o.Description = "Nombre Aseguradora"
         o.Pattern = "[^|]{3,50}"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_AEREO)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.TRANSPORTE_AEREO, "NumPolizaSeguro", eTipoObligacion.OPCIONAL)
         o.Description = "Núm. Póliza Seguro"
         o.Pattern = "[^|]{3,30}"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_AEREO)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.TRANSPORTE_AEREO, "NumeroGuia", eTipoObligacion.OBLIGATORIO)
         o.Description = "Numero Guía"
         ' NumeroGuia is OBLIGATORIO and limited to 12 to 15 non-pipe characters. LugarContrato,
         ' below, is OPCIONAL with no pattern.
         o.Pattern = "[^|]{12,15}"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_AEREO)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.TRANSPORTE_AEREO, "LugarContrato", eTipoObligacion.OPCIONAL)
         o.Description = "Lugar Contrato"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_AEREO)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.TRANSPORTE_AEREO, "RFCTransportista", eTipoObligacion.OPCIONAL)
         o.Description = "RFC Transportista"
         ' RFCTransportista and RFCEmbarcador use the books "Transportista" and "Embarcador", both
         ' keyed by RFC. This follows the same RFC-keyed lookup shape as the eOperadores-style
         ' books used in the figure sections.
         o.HelpBookName = "Transportista"
         o.HelpKeyFieldName = "RFC"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_AEREO)
         p.Add(o)
         ' CodigoTransportista is the only OBLIGATORIO entry among the carrier fields. The rest of
         ' the carrier group is OPCIONAL or CONDICIONAL.
         o = New CLS_Field_Info(eCartaPorteSeccion.TRANSPORTE_AEREO, "CodigoTransportista", eTipoObligacion.OBLIGATORIO)
         o.Description = "Código Transportista"
         o.HelpBookName = "c_CodigoTransporteAereo"
         o.HelpKeyFieldName = "CLAVE"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_AEREO)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.TRANSPORTE_AEREO, "NumRegIdTribTranspor", eTipoObligacion.CONDICIONAL)
         o.Description = "Núm. Reg. Id Trib. Transp."
         o.Pattern = "[^|]{6,40}"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_AEREO)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.TRANSPORTE_AEREO, "ResidenciaFiscalTranspor", eTipoObligacion.CONDICIONAL)
         o.Description = "Residencia Fiscal Transp."
         o.HelpBookName = "CFDIPais"
         o.HelpKeyFieldName = "Clave"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_AEREO)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.TRANSPORTE_AEREO, "NombreTransportista", eTipoObligacion.OPCIONAL)
         o.Description = "Nombre Transportista"
         o.Pattern = "[^|]{1,254}"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_AEREO)
         p.Add(o)

         o = New CLS_Field_Info(eCartaPorteSeccion.TRANSPORTE_AEREO, "RFCEmbarcador", eTipoObligacion.OPCIONAL)
         o.Description = "RFC Embarcador"
         o.HelpBookName = "Embarcador"
         o.HelpKeyFieldName = "RFC"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_AEREO)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.TRANSPORTE_AEREO, "NumRegIdTribEmbarc", eTipoObligacion.CONDICIONAL)
         o.Description = "Núm. Reg. Id Trib. Embarc."
         o.Pattern = "[^|]{6,40}"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_AEREO)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.TRANSPORTE_AEREO, "ResidenciaFiscalEmbarc", eTipoObligacion.CONDICIONAL)
         o.Description = "Residencia Fiscal Embarc."
         o.HelpBookName = "CFDIPais"
         o.HelpKeyFieldName = "Clave"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_AEREO)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.TRANSPORTE_AEREO, "NombreEmbarcador", eTipoObligacion.OPCIONAL)
         o.Description = "Nombre Embarcador"
         o.Pattern = "[^|]{1,254}"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_AEREO)
         p.Add(o)

         hita = Nothing


         ' The TRANSPORTE_FERROVIARIO section has four entries tagged rail. TipoDeServicio is
         ' OBLIGATORIO, the insurance pair is OPCIONAL with the shared patterns, and Concesionario
         ' is CONDICIONAL with no book or pattern.
         Dim hitf As CartaPorte.CartaPorteMercanciasTransporteFerroviario = Nothing
         'NODO Transporte Ferroviario
         o = New CLS_Field_Info(eCartaPorteSeccion.TRANSPORTE_FERROVIARIO, "TipoDeServicio", eTipoObligacion.OBLIGATORIO)
         o.Description = "Tipo de Servicio"
         o.HelpBookName = "c_TipoDeServicio"
         o.HelpKeyFieldName = "CLAVE"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_FERROVIARIO)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.TRANSPORTE_FERROVIARIO, "NombreAseg", eTipoObligacion.OPCIONAL)
         o.Description = "Nombre Aseguradora"
         o.Pattern = "[^|]{3,50}"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_FERROVIARIO)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.TRANSPORTE_FERROVIARIO, "NumPolizaSeguro", eTipoObligacion.OPCIONAL)
         o.Description = "Núm. Póliza Seguro"
         o.Pattern = "[^|]{3,30}"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_FERROVIARIO)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.TRANSPORTE_FERROVIARIO, "Concesionario", eTipoObligacion.CONDICIONAL)
         o.Description = "Concesionario"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_FERROVIARIO)
         p.Add(o)

         hitf = Nothing

         ' The DERECHOS_DE_PASO section has two OBLIGATORIO rail entries. TipoDerechoDePaso looks
         ' up c_DerechosDePaso, and KilometrajePagado carries no pattern.
         Dim hidp As CartaPorte.CartaPorteMercanciasTransporteFerroviarioDerechosDePaso = Nothing

         'NODO DerechosDePaso
         o = New CLS_Field_Info(eCartaPorteSeccion.DERECHOS_DE_PASO, "TipoDerechoDePaso", eTipoObligacion.OBLIGATORIO)
         o.Description = "Tipo Derecho de Paso"
         o.HelpBookName = "c_DerechosDePaso"
         o.HelpKeyFieldName = "CLAVE"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_FERROVIARIO)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.DERECHOS_DE_PASO, "KilometrajePagado", eTipoObligacion.OBLIGATORIO)
         o.Description = "Kilometraje Pagado"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_FERROVIARIO)
         p.Add(o)

         hidp = Nothing

         ' All four CARRO entries are OBLIGATORIO and tagged rail. MatriculaCarro takes 6 to 15
         ' non-pipe characters, GuiaCarro 1 to 15, and ToneladasNetasCarro has no pattern.
         Dim hicarr As CartaPorte.CartaPorteMercanciasTransporteFerroviarioCarro = Nothing

         'NODO Carro
         o = New CLS_Field_Info(eCartaPorteSeccion.CARRO, "TipoCarro", eTipoObligacion.OBLIGATORIO)
         o.Description = "Tipo Carro"
         o.HelpBookName = "c_TipoCarro"
         o.HelpKeyFieldName = "CLAVE"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_FERROVIARIO)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.CARRO, "MatriculaCarro", eTipoObligacion.OBLIGATORIO)
         o.Description = "Matrícula"
         o.Pattern = "[^|]{6,15}"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_FERROVIARIO)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.CARRO, "GuiaCarro", eTipoObligacion.OBLIGATORIO)
         o.Description = "Guía"
         o.Pattern = "[^|]{1,15}"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_FERROVIARIO)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.CARRO, "ToneladasNetasCarro", eTipoObligacion.OBLIGATORIO)
         o.Description = "ToneladasNetas"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_FERROVIARIO)
         p.Add(o)

         hicarr = Nothing


         ' The rail CONTENEDOR section has three OBLIGATORIO entries. The weights
         ' PesoContenedorVacio and PesoNetoMercancia have no pattern, and TipoContenedor uses
         ' c_Contenedor, not the maritime book.
         Dim hicarrc As CartaPorte.CartaPorteMercanciasTransporteFerroviarioCarroContenedor = Nothing

         'NODO Contenedor
         o = New CLS_Field_Info(eCartaPorteSeccion.CONTENEDOR, "TipoContenedor", eTipoObligacion.OBLIGATORIO)
         o.Description = "Tipo Contenedor"
         o.HelpBookName = "c_Contenedor"
         o.HelpKeyFieldName = "CLAVE"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_FERROVIARIO)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.CONTENEDOR, "PesoContenedorVacio", eTipoObligacion.OBLIGATORIO)
         o.Description = "Peso Contenedor Vacío"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_FERROVIARIO)
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.CONTENEDOR, "PesoNetoMercancia", eTipoObligacion.OBLIGATORIO)
         o.Description = "Peso Neto Mercancía"
         o.TipoTransporte.Add(eTipoTransporte.TRANSPORTE_FERROVIARIO)
         p.Add(o)

         hicarrc = Nothing


         ' FIGURA_TRANSPORTE has a single entry, CveTransporte. It is OBLIGATORIO, has no modes
         ' and reuses the c_CveTransporte book.
         Dim hift As CartaPorte.CartaPorteFiguraTransporte = Nothing
         'NODO TiposFigura
         o = New CLS_Field_Info(eCartaPorteSeccion.FIGURA_TRANSPORTE, "CveTransporte", eTipoObligacion.OBLIGATORIO)
         o.Description = "Clave Transporte"
         o.HelpBookName = "c_CveTransporte"
         o.HelpKeyFieldName = "CLAVE"
         p.Add(o)

         hift = Nothing

         ' The four figure sections (OPERADOR, PROPIETARIO, ARRENDATARIO, NOTIFICADO) share one
         ' shape: a CONDICIONAL RFC lookup keyed by RFC in an e-prefixed book, an OPCIONAL name of
         ' 1 to 254 characters, and a CONDICIONAL NumRegIdTrib and ResidenciaFiscal. Each field
         ' name ends with the figure's name. OPERADOR alone adds NumLicencia.
         Dim hiftop As CartaPorte.CartaPorteFiguraTransporteOperadoresOperador = Nothing
         'NODO Operador
         o = New CLS_Field_Info(eCartaPorteSeccion.OPERADOR, "RFCOperador", eTipoObligacion.CONDICIONAL)
         o.Description = "RFC"
         o.HelpBookName = "eOperadores"
         o.HelpKeyFieldName = "RFC"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.OPERADOR, "NumLicencia", eTipoObligacion.CONDICIONAL)
         o.Description = "Núm. Licencia"
         ' NumLicencia accepts 6 to 16 non-pipe characters, a narrower upper bound than the 40
         ' allowed for the tax registration fields beside it.
         o.Pattern = "[^|]{6,16}"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.OPERADOR, "NombreOperador", eTipoObligacion.OPCIONAL)
         o.Description = "Nombre"
         o.Pattern = "[^|]{1,254}"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.OPERADOR, "NumRegIdTribOperador", eTipoObligacion.CONDICIONAL)
         o.Description = "Núm. Reg. Id Trib."
         o.Pattern = "[^|]{6,40}"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.OPERADOR, "ResidenciaFiscalOperador", eTipoObligacion.CONDICIONAL)
         o.Description = "Residencia Fiscal"
         o.HelpBookName = "CFDIPais"
         o.HelpKeyFieldName = "Clave"
         p.Add(o)

         hiftop = Nothing

         ' The operator's address repeats the ten-field address block. The only difference is the
         ' OPERADOR_DOMICILIO section value, which is how a consumer tells these entries from the
         ' other address copies.
         Dim hiftopd As CartaPorte.CartaPorteFiguraTransporteOperadoresOperadorDomicilio = Nothing
         'NODO Domicilio
         o = New CLS_Field_Info(eCartaPorteSeccion.OPERADOR_DOMICILIO, "Calle", eTipoObligacion.OBLIGATORIO)
         o.Description = "Calle"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.OPERADOR_DOMICILIO, "NumeroExterior", eTipoObligacion.OPCIONAL)
         o.Description = "Número Exterior"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.OPERADOR_DOMICILIO, "NumeroInterior", eTipoObligacion.OPCIONAL)
         o.Description = "Número Interior"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.OPERADOR_DOMICILIO, "Colonia", eTipoObligacion.OPCIONAL)
         o.Description = "Colonia"
         o.HelpBookName = "c_Colonia"
         o.HelpKeyFieldName = "COLONIA"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.OPERADOR_DOMICILIO, "Localidad", eTipoObligacion.OPCIONAL)
         o.Description = "Localidad"
         o.HelpBookName = "c_Localidad"
         o.HelpKeyFieldName = "LOCALIDAD"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.OPERADOR_DOMICILIO, "Referencia", eTipoObligacion.OPCIONAL)
         o.Description = "Referencia"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.OPERADOR_DOMICILIO, "Municipio", eTipoObligacion.OPCIONAL)
         o.Description = "Municipio"
         o.HelpBookName = "c_Municipio"
         o.HelpKeyFieldName = "MUNICIPIO"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.OPERADOR_DOMICILIO, "Estado", eTipoObligacion.OBLIGATORIO)
         o.Description = "Estado"
         o.HelpBookName = "CCEEstado"
         o.HelpKeyFieldName = "Clave"
         o.Pattern = "[^|]{1,30}"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.OPERADOR_DOMICILIO, "Pais", eTipoObligacion.OBLIGATORIO)
         o.Description = "País"
         o.HelpBookName = "CFDIPais"
         o.HelpKeyFieldName = "Clave"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.OPERADOR_DOMICILIO, "CodigoPostal", eTipoObligacion.OBLIGATORIO)
         o.Description = "Código Postal"
         o.HelpBookName = "CFDICodigoPostal"
         o.HelpKeyFieldName = "CodigoPostal"
         p.Add(o)

         hiftopd = Nothing

         ' The PROPIETARIO section follows the figure shape without the licence field.
         ' RFCPropietario resolves against ePropietarios keyed by RFC.
         Dim hiftprop As CartaPorte.CartaPorteFiguraTransportePropietario = Nothing
         'NODO Propietario
         o = New CLS_Field_Info(eCartaPorteSeccion.PROPIETARIO, "RFCPropietario", eTipoObligacion.CONDICIONAL)
         o.Description = "RFC"
         o.HelpBookName = "ePropietarios"
         o.HelpKeyFieldName = "RFC"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.PROPIETARIO, "NombrePropietario", eTipoObligacion.OPCIONAL)
         o.Description = "Nombre"
         o.Pattern = "[^|]{1,254}"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.PROPIETARIO, "NumRegIdTribPropietario", eTipoObligacion.CONDICIONAL)
         o.Description = "Núm. Reg. Id Trib."
         o.Pattern = "[^|]{6,40}"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.PROPIETARIO, "ResidenciaFiscalPropietario", eTipoObligacion.CONDICIONAL)
         o.Description = "Residencia Fiscal"
         o.HelpBookName = "CFDIPais"
         o.HelpKeyFieldName = "Clave"
         p.Add(o)

         hiftprop = Nothing

         ' The owner's address is another copy of the ten-field address block, distinguished only
         ' by PROPIETARIO_DOMICILIO.
         Dim hiftpropd As CartaPorte.CartaPorteFiguraTransportePropietarioDomicilio = Nothing
         'NODO Domicilio
         o = New CLS_Field_Info(eCartaPorteSeccion.PROPIETARIO_DOMICILIO, "Calle", eTipoObligacion.OBLIGATORIO)
         o.Description = "Calle"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.PROPIETARIO_DOMICILIO, "NumeroExterior", eTipoObligacion.OPCIONAL)
         o.Description = "Número Exterior"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.PROPIETARIO_DOMICILIO, "NumeroInterior", eTipoObligacion.OPCIONAL)
         o.Description = "Número Interior"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.PROPIETARIO_DOMICILIO, "Colonia", eTipoObligacion.OPCIONAL)
         o.Description = "Colonia"
         o.HelpBookName = "c_Colonia"
         o.HelpKeyFieldName = "COLONIA"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.PROPIETARIO_DOMICILIO, "Localidad", eTipoObligacion.OPCIONAL)
         o.Description = "Localidad"
         o.HelpBookName = "c_Localidad"
         o.HelpKeyFieldName = "LOCALIDAD"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.PROPIETARIO_DOMICILIO, "Referencia", eTipoObligacion.OPCIONAL)
         o.Description = "Referencia"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.PROPIETARIO_DOMICILIO, "Municipio", eTipoObligacion.OPCIONAL)
         o.Description = "Municipio"
         o.HelpBookName = "c_Municipio"
         o.HelpKeyFieldName = "MUNICIPIO"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.PROPIETARIO_DOMICILIO, "Estado", eTipoObligacion.OBLIGATORIO)
         o.Description = "Estado"
         o.HelpBookName = "CCEEstado"
         o.HelpKeyFieldName = "Clave"
         o.Pattern = "[^|]{1,30}"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.PROPIETARIO_DOMICILIO, "Pais", eTipoObligacion.OBLIGATORIO)
         o.Description = "País"
         o.HelpBookName = "CFDIPais"
         o.HelpKeyFieldName = "Clave"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.PROPIETARIO_DOMICILIO, "CodigoPostal", eTipoObligacion.OBLIGATORIO)
         o.Description = "Código Postal"
         o.HelpBookName = "CFDICodigoPostal"
         o.HelpKeyFieldName = "CodigoPostal"
         p.Add(o)

         hiftpropd = Nothing

         ' The ARRENDATARIO section follows the same four-field figure shape. RFCArrendatario
         ' resolves against eArrendatarios keyed by RFC.
         Dim hiftarrend As CartaPorte.CartaPorteFiguraTransporteArrendatario = Nothing
         'NODO Arrendatario
         o = New CLS_Field_Info(eCartaPorteSeccion.ARRENDATARIO, "RFCArrendatario", eTipoObligacion.CONDICIONAL)
         o.Description = "RFC"
         o.HelpBookName = "eArrendatarios"
         o.HelpKeyFieldName = "RFC"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.ARRENDATARIO, "NombreArrendatario", eTipoObligacion.OPCIONAL)
         o.Description = "Nombre"
         o.Pattern = "[^|]{1,254}"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.ARRENDATARIO, "NumRegIdTribArrendatario", eTipoObligacion.CONDICIONAL)
         o.Description = "Núm. Reg. Id Trib."
         o.Pattern = "[^|]{6,40}"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.ARRENDATARIO, "ResidenciaFiscalArrendatario", eTipoObligacion.CONDICIONAL)
         o.Description = "Residencia Fiscal"
         o.HelpBookName = "CFDIPais"
         o.HelpKeyFieldName = "Clave"
         p.Add(o)

         hiftarrend = Nothing

         ' The lessee's address is a further copy of the address block under
         ' ARRENDATARIO_DOMICILIO.
         Dim hiftarrendd As CartaPorte.CartaPorteFiguraTransporteArrendatarioDomicilio = Nothing
         'NODO Domicilio
         o = New CLS_Field_Info(eCartaPorteSeccion.ARRENDATARIO_DOMICILIO, "Calle", eTipoObligacion.OBLIGATORIO)
         o.Description = "Calle"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.ARRENDATARIO_DOMICILIO, "NumeroExterior", eTipoObligacion.OPCIONAL)
         o.Description = "Número Exterior"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.ARRENDATARIO_DOMICILIO, "NumeroInterior", eTipoObligacion.OPCIONAL)
         o.Description = "Número Interior"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.ARRENDATARIO_DOMICILIO, "Colonia", eTipoObligacion.OPCIONAL)
         o.Description = "Colonia"
         o.HelpBookName = "c_Colonia"
         o.HelpKeyFieldName = "COLONIA"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.ARRENDATARIO_DOMICILIO, "Localidad", eTipoObligacion.OPCIONAL)
         o.Description = "Localidad"
         o.HelpBookName = "c_Localidad"
         o.HelpKeyFieldName = "LOCALIDAD"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.ARRENDATARIO_DOMICILIO, "Referencia", eTipoObligacion.OPCIONAL)
         o.Description = "Referencia"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.ARRENDATARIO_DOMICILIO, "Municipio", eTipoObligacion.OPCIONAL)
         o.Description = "Municipio"
         o.HelpBookName = "c_Municipio"
         o.HelpKeyFieldName = "MUNICIPIO"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.ARRENDATARIO_DOMICILIO, "Estado", eTipoObligacion.OBLIGATORIO)
         o.Description = "Estado"
         o.HelpBookName = "CCEEstado"
         o.HelpKeyFieldName = "Clave"
         o.Pattern = "[^|]{1,30}"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.ARRENDATARIO_DOMICILIO, "Pais", eTipoObligacion.OBLIGATORIO)
         o.Description = "País"
         o.HelpBookName = "CFDIPais"
         o.HelpKeyFieldName = "Clave"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.ARRENDATARIO_DOMICILIO, "CodigoPostal", eTipoObligacion.OBLIGATORIO)
         o.Description = "Código Postal"
         o.HelpBookName = "CFDICodigoPostal"
         o.HelpKeyFieldName = "CodigoPostal"
         p.Add(o)

         hiftarrendd = Nothing

         ' The NOTIFICADO section completes the figure sections with the same four-field shape.
         ' RFCNotificado resolves against eNotificados keyed by RFC.
         Dim hiftnot As CartaPorte.CartaPorteFiguraTransporteNotificado = Nothing
         'NODO Notificado
         o = New CLS_Field_Info(eCartaPorteSeccion.NOTIFICADO, "RFCNotificado", eTipoObligacion.CONDICIONAL)
         o.Description = "RFC"
         o.HelpBookName = "eNotificados"
         o.HelpKeyFieldName = "RFC"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.NOTIFICADO, "NombreNotificado", eTipoObligacion.OPCIONAL)
         o.Description = "Nombre"
         o.Pattern = "[^|]{1,254}"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.NOTIFICADO, "NumRegIdTribNotificado", eTipoObligacion.CONDICIONAL)
         o.Description = "Núm. Reg. Id Trib."
         o.Pattern = "[^|]{6,40}"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.NOTIFICADO, "ResidenciaFiscalNotificado", eTipoObligacion.CONDICIONAL)
         o.Description = "Residencia Fiscal"
         o.HelpBookName = "CFDIPais"
         o.HelpKeyFieldName = "Clave"
         p.Add(o)

         hiftnot = Nothing

         ' The notified party's address is the last copy of the address block, under
         ' NOTIFICADO_DOMICILIO. Its Pais Description is written without the accent that the other
         ' copies use.
         Dim hiftnotd As CartaPorte.CartaPorteFiguraTransporteNotificadoDomicilio = Nothing
         'NODO Domicilio
         o = New CLS_Field_Info(eCartaPorteSeccion.NOTIFICADO_DOMICILIO, "Calle", eTipoObligacion.OBLIGATORIO)
         o.Description = "Calle"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.NOTIFICADO_DOMICILIO, "NumeroExterior", eTipoObligacion.OPCIONAL)
         o.Description = "Número Exterior"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.NOTIFICADO_DOMICILIO, "NumeroInterior", eTipoObligacion.OPCIONAL)
         o.Description = "Número Interior"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.NOTIFICADO_DOMICILIO, "Colonia", eTipoObligacion.OPCIONAL)
         o.Description = "Colonia"
         o.HelpBookName = "c_Colonia"
         o.HelpKeyFieldName = "COLONIA"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.NOTIFICADO_DOMICILIO, "Localidad", eTipoObligacion.OPCIONAL)
         o.Description = "Localidad"
         o.HelpBookName = "c_Localidad"
         o.HelpKeyFieldName = "LOCALIDAD"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.NOTIFICADO_DOMICILIO, "Referencia", eTipoObligacion.OPCIONAL)
         o.Description = "Referencia"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.NOTIFICADO_DOMICILIO, "Municipio", eTipoObligacion.OPCIONAL)
         o.Description = "Municipio"
         o.HelpBookName = "c_Municipio"
         o.HelpKeyFieldName = "MUNICIPIO"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.NOTIFICADO_DOMICILIO, "Estado", eTipoObligacion.OBLIGATORIO)
         o.Description = "Estado"
         o.HelpBookName = "CCEEstado"
         o.HelpKeyFieldName = "Clave"
         o.Pattern = "[^|]{1,30}"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.NOTIFICADO_DOMICILIO, "Pais", eTipoObligacion.OBLIGATORIO)
         o.Description = "Pais"
         o.HelpBookName = "CFDIPais"
         o.HelpKeyFieldName = "Clave"
         p.Add(o)
         o = New CLS_Field_Info(eCartaPorteSeccion.NOTIFICADO_DOMICILIO, "CodigoPostal", eTipoObligacion.OBLIGATORIO)
         o.Description = "Código Postal"
         o.HelpBookName = "CFDICodigoPostal"
         o.HelpKeyFieldName = "CodigoPostal"
         p.Add(o)

         hiftnotd = Nothing

         ' Returns the list built above. It is never Nothing, and its contents and order are fixed
         ' by the literals in this method, so two calls yield equal but separate lists.
         Return p

      End Function


#End Region
#End Region
#End Region

   End Class
End Namespace
