' Sorts a comprobante of type cfdv2_2, cfdv3_2 or cfdv3_3 into "Clientes", "Proveedores" or
' "Recibos de Nómina" by comparing its Emisor and Receptor RFCs with the registered companies and
' with FacturakInfo, and reads local-tax data from implocal:ImpuestosLocales elements in
' Complemento.Any. Each GetComprobanteOrigen overload calls an issuer check (IsFactrua family) and
' a receiver check (IsValidaNet family), then looks at the Nomina table of ActualDataSet before
' picking a label. The local-tax methods turn each matching XML element into a DataSet through
' XmlTextReader and DataSet.ReadXml and copy its rows into info objects. FacturakInfo is
' dereferenced on every RFC check, while CompanyList, where used, falls back to a fresh
' CLS_ComConBAL query when it is Nothing.
Imports System.Xml
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports System.Collections.Generic
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3


Namespace Business
    Partial Public Class CLS_IoXMLBAL

#Region "Propiedades"

        ''' <summary>
        ''' Convenience overload: the file is loaded before the Try of the other overload runs, so
        ''' load or parse errors from LoadFromFile reach the caller unchanged.
        ''' </summary>
        Public Function GetComprobanteOrigen3_3(ByVal fullFileName As String) As String
            Return Me.GetComprobanteOrigen3_3(cfdv3_3.Comprobante.LoadFromFile(fullFileName))
        End Function

        Public Function GetComprobanteOrigen3_3(ByVal Comprobante As cfdv3_3.Comprobante) As String
            Try
                ' Both checks always run before any decision; a missing Emisor or Receptor RFC
                ' makes Trim throw, which the Catch below turns into a plain Exception.
                Dim er_Factra As Boolean = IsFactrua3_3(Comprobante)
                Dim er_ValidaNet As Boolean = IsValidaNet3_3(Comprobante)


                ' A comprobante qualifies when the registered companies or FacturakInfo appear as
                ' issuer or receiver; otherwise the Else branch throws.
                If (er_Factra Or er_ValidaNet) Then

                    ' Payroll takes precedence over the issuer/receiver result, but only after the
                    ' RFC test passed and only when ActualDataSet exists, has a "Nomina" table and
                    ' that table has at least one row.
                    If (ActualDataSet IsNot Nothing) Then
                        If ActualDataSet.Tables.Contains("Nomina") Then
                            If ActualDataSet.Tables("Nomina").Rows.Count > 0 Then
                                Return "Recibos de Nómina"
                            End If
                        End If
                    End If

                    ' When both checks match (a company invoicing itself), the issuer result wins
                    ' and the label is "Clientes".
                    If er_Factra Then
                        Return "Clientes"
                    Else
                        Return "Proveedores"
                    End If

                Else
                    Throw New Exception("Este comprobante no fue emitido por, ni para esta empresa.")
                End If
            Catch ex As Exception
                ' Callers receive a new Exception carrying only the original message text, for
                ' both the "not for this company" case and any failure in the checks.
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Same decision sequence as the 3.3 overload, using the cfdv3_2 checks, whose property
        ''' names are lower-case (rfc).
        ''' </summary>
        Function GetComprobanteOrigen(ByVal Comprobante As cfdv3_2.Comprobante) As String
            Try
                Dim er_Factra As Boolean = IsFactrua(Comprobante)
                Dim er_ValidaNet As Boolean = IsValidaNet(Comprobante)


                If (er_Factra Or er_ValidaNet) Then

                    If (ActualDataSet IsNot Nothing) Then
                        If ActualDataSet.Tables.Contains("Nomina") Then
                            If ActualDataSet.Tables("Nomina").Rows.Count > 0 Then
                                Return "Recibos de Nómina"
                            End If
                        End If
                    End If

                    If er_Factra Then
                        Return "Clientes"
                    Else
                        Return "Proveedores"
                    End If

                Else
                    Throw New Exception("Este comprobante no fue emitido por, ni para esta empresa.")
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Same decision sequence for cfdv2_2; its checks never consult CompanyList and always
        ''' query CLS_ComConBAL.
        ''' </summary>
        Function GetComprobanteOrigen2_2(ByVal Comprobante As cfdv2_2.Comprobante) As String
            Try
                Dim er_Factra As Boolean = IsFactrua2_2(Comprobante)
                Dim er_ValidaNet As Boolean = IsValidaNet2_2(Comprobante)


                If (er_Factra Or er_ValidaNet) Then

                    If (ActualDataSet IsNot Nothing) Then
                        If ActualDataSet.Tables.Contains("Nomina") Then
                            If ActualDataSet.Tables("Nomina").Rows.Count > 0 Then
                                Return "Recibos de Nómina"
                            End If
                        End If
                    End If

                    If er_Factra Then
                        Return "Clientes"
                    Else
                        Return "Proveedores"
                    End If

                Else
                    Throw New Exception("Este comprobante no fue emitido por, ni para esta empresa.")
                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Returns True when the Emisor RFC equals the RFC of any company in the list or of
        ''' FacturakInfo, comparing after trimming both sides, so "ABC " matches "ABC".
        ''' </summary>
        Private Function IsFactrua(ByVal Comprobante As cfdv3_2.Comprobante) As Boolean
            'Vemos si coinciden los RFC'S de cualquiera de las empresas dadas de alta en la tabla de Compañias
            Dim CompConBAL As New CLS_ComConBAL
            Dim CompConList As New List(Of CLS_CompConInfo)
            ' A preloaded CompanyList is preferred, which avoids a GetEntityObjects query on every
            ' call; the newly constructed list on the previous line is replaced here either way.
            CompConList = If(CompanyList IsNot Nothing, CompanyList, CompConBAL.GetEntityObjects())

            If Not CompConList Is Nothing Then
                For Each CompConItem As CLS_CompConInfo In CompConList
                    ' String.Compare without options is case-sensitive, so "abc" does not match
                    ' "ABC"; a company whose RFC is Nothing makes Trim throw and ends the search
                    ' with an exception.
                    If String.Compare(CompConItem.RFC.Trim(), Comprobante.Emisor.rfc.Trim()) = 0 Then
                        Return True
                    End If
                Next
            End If
            'Pero siempre Checamos la empresa Facturak 
            If String.Compare(FacturakInfo.Rfc.Trim(), Comprobante.Emisor.rfc.Trim()) = 0 Then
                Return True
            Else
                Return False
            End If
        End Function


        ''' <summary>
        ''' Issuer check for cfdv2_2; unlike the 3.2 and 3.3 variants, it always calls
        ''' GetEntityObjects and ignores CompanyList.
        ''' </summary>
        Private Function IsFactrua2_2(ByVal Comprobante As cfdv2_2.Comprobante) As Boolean
            'Vemos si coinciden los RFC'S de cualquiera de las empresas dadas de alta en la tabla de Compañias
            Dim CompConBAL As New CLS_ComConBAL
            Dim CompConList As New List(Of CLS_CompConInfo)
            CompConList = CompConBAL.GetEntityObjects()
            If Not CompConList Is Nothing Then
                For Each CompConItem As CLS_CompConInfo In CompConList
                    If String.Compare(CompConItem.RFC.Trim(), Comprobante.Emisor.rfc.Trim()) = 0 Then
                        Return True
                    End If
                Next
            End If
            'Pero siempre Checamos la empresa Facturak 
            If String.Compare(FacturakInfo.Rfc.Trim(), Comprobante.Emisor.rfc.Trim()) = 0 Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Issuer check for cfdv3_3, identical in logic to IsFactrua but reading the Pascal-cased
        ''' Emisor.Rfc property.
        ''' </summary>
        Private Function IsFactrua3_3(ByVal Comprobante As cfdv3_3.Comprobante) As Boolean
            'Vemos si coinciden los RFC'S de cualquiera de las empresas dadas de alta en la tabla de Compañias
            Dim CompConBAL As New CLS_ComConBAL
            Dim CompConList As New List(Of CLS_CompConInfo)
            CompConList = If(CompanyList IsNot Nothing, CompanyList, CompConBAL.GetEntityObjects())

            If Not CompConList Is Nothing Then
                For Each CompConItem As CLS_CompConInfo In CompConList
                    If String.Compare(CompConItem.RFC.Trim(), Comprobante.Emisor.Rfc.Trim()) = 0 Then
                        Return True
                    End If
                Next
            End If
            'Pero siempre Checamos la empresa Facturak 
            If String.Compare(FacturakInfo.Rfc.Trim(), Comprobante.Emisor.Rfc.Trim()) = 0 Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Receiver counterpart of IsFactrua: the same list lookup and FacturakInfo fallback,
        ''' applied to Receptor.rfc.
        ''' </summary>
        Private Function IsValidaNet(ByVal Comprobante As cfdv3_2.Comprobante) As Boolean
            'Vemos si coinciden los RFC'S de cualquiera de las empresas dadas de alta en la tabla de Compañias
            Dim CompConBAL As New CLS_ComConBAL
            Dim CompConList As New List(Of CLS_CompConInfo)
            CompConList = If(CompanyList IsNot Nothing, CompanyList, CompConBAL.GetEntityObjects())

            If CompConList IsNot Nothing Then
                For Each CompConItem As CLS_CompConInfo In CompConList
                    If String.Compare(CompConItem.RFC.Trim(), Comprobante.Receptor.rfc.Trim()) = 0 Then
                        Return True
                    End If
                Next
            End If
            'Pero siempre Checamos la empresa Facturak 
            If String.Compare(FacturakInfo.Rfc.Trim(), Comprobante.Receptor.rfc.Trim()) = 0 Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Receiver check for cfdv2_2; like IsFactrua2_2 it always queries CLS_ComConBAL rather
        ''' than reading CompanyList.
        ''' </summary>
        Private Function IsValidaNet2_2(ByVal Comprobante As cfdv2_2.Comprobante) As Boolean
            'Vemos si coinciden los RFC'S de cualquiera de las empresas dadas de alta en la tabla de Compañias
            Dim CompConBAL As New CLS_ComConBAL
            Dim CompConList As New List(Of CLS_CompConInfo)
            CompConList = CompConBAL.GetEntityObjects()

            If CompConList IsNot Nothing Then
                For Each CompConItem As CLS_CompConInfo In CompConList
                    If String.Compare(CompConItem.RFC.Trim(), Comprobante.Receptor.rfc.Trim()) = 0 Then
                        Return True
                    End If
                Next
            End If
            'Pero siempre Checamos la empresa Facturak 
            If String.Compare(FacturakInfo.Rfc.Trim(), Comprobante.Receptor.rfc.Trim()) = 0 Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Receiver check for cfdv3_3, reading Receptor.Rfc with the same list-then-FacturakInfo
        ''' order.
        ''' </summary>
        Private Function IsValidaNet3_3(ByVal Comprobante As cfdv3_3.Comprobante) As Boolean
            'Vemos si coinciden los RFC'S de cualquiera de las empresas dadas de alta en la tabla de Compañias
            Dim CompConBAL As New CLS_ComConBAL
            Dim CompConList As New List(Of CLS_CompConInfo)
            CompConList = If(CompanyList IsNot Nothing, CompanyList, CompConBAL.GetEntityObjects())

            If CompConList IsNot Nothing Then
                For Each CompConItem As CLS_CompConInfo In CompConList
                    If String.Compare(CompConItem.RFC.Trim(), Comprobante.Receptor.Rfc.Trim()) = 0 Then
                        Return True
                    End If
                Next
            End If
            'Pero siempre Checamos la empresa Facturak 
            If String.Compare(FacturakInfo.Rfc.Trim(), Comprobante.Receptor.Rfc.Trim()) = 0 Then
                Return True
            Else
                Return False
            End If
        End Function

#End Region

#Region "Funciones"

        ''' <summary>
        ''' Writes ISH rate and amount into gMaestraInfo from local transfer taxes; when several
        ''' rows match, later rows overwrite earlier ones, so the last matching row decides, and
        ''' with no match gMaestraInfo is left untouched.
        ''' </summary>
        Public Sub SetImpuestoISH(ByRef gMaestraInfo As CLS_gMaestraInfo, ByVal Comprobante As cfdv3_2.Comprobante)
            ' Complemento and its Any collection are dereferenced directly here, so a comprobante
            ' without a complement throws before any element is read; this method has no Try
            ' block.
            Dim Count As Integer = Comprobante.Complemento.Any.Count
            Dim IndexAny As Integer = 0

            While IndexAny <= Count
                For Each nodeItem As XmlElement In Comprobante.Complemento.Any
                    ' The comparison uses the qualified name, so only elements written with the
                    ' "implocal" prefix are recognised.
                    If nodeItem.Name = "implocal:ImpuestosLocales" Then
                        'Veificar si hay trasladosLocales
                        Dim nodos As XmlElement
                        If nodeItem.GetElementsByTagName("implocal:TrasladosLocales").Count > 0 Then
                            ' In the 3.2 variant every TrasladosLocales element is read.
                            For i As Integer = 0 To nodeItem.GetElementsByTagName("implocal:TrasladosLocales").Count - 1
                            nodos = nodeItem.GetElementsByTagName("implocal:TrasladosLocales").Item(i)
                            ' The element's OuterXml is parsed as a standalone fragment so
                            ' DataSet.ReadXml can infer a table whose columns come from the
                            ' element's attributes.
                            Dim s As New XmlTextReader(nodos.OuterXml, XmlNodeType.Element, Nothing)
                            Dim dsT As New DataSet()
                            dsT.ReadXml(s)
                            Dim dt As DataTable
                            dt = dsT.Tables(0)
                            For Each dr As DataRow In dt.Rows
                                ' ToUpper makes the match case-insensitive: an ImpLocTrasladado of
                                ' "ish" or "Impuesto sobre Hospedaje" both qualify, and a row
                                ' without that column makes the indexer throw.
                                If dr("ImpLocTrasladado").ToString.ToUpper = "ISH" OrElse dr("ImpLocTrasladado").ToString.ToUpper = "IMPUESTO SOBRE HOSPEDAJE" Then
                                    gMaestraInfo.ISHPorcentaje = dr("TasadeTraslado")
                                    gMaestraInfo.ISHImporte = dr("Importe")
                                End If
                            Next
                            Next
                        End If
                    End If
                Next
                IndexAny += 1
            End While
        End Sub

        ''' <summary>
        ''' cfdv3_3 overload with the same scan and last-match-wins assignment as the cfdv3_2
        ''' version.
        ''' </summary>
        Public Sub SetImpuestoISH(ByRef gMaestraInfo As CLS_gMaestraInfo, ByVal Comprobante As cfdv3_3.Comprobante)
            Dim Count As Integer = Comprobante.Complemento.Any.Count
            Dim IndexAny As Integer = 0

            While IndexAny <= Count
                For Each nodeItem As XmlElement In Comprobante.Complemento.Any
                    If nodeItem.Name = "implocal:ImpuestosLocales" Then
                        'Veificar si hay trasladosLocales
                        Dim nodos As XmlElement
                        If nodeItem.GetElementsByTagName("implocal:TrasladosLocales").Count > 0 Then
                            ' As in the 3.2 overload, every TrasladosLocales element is read
                            ' here.
                            For i As Integer = 0 To nodeItem.GetElementsByTagName("implocal:TrasladosLocales").Count - 1
                                nodos = nodeItem.GetElementsByTagName("implocal:TrasladosLocales").Item(i)
                                Dim s As New XmlTextReader(nodos.OuterXml, XmlNodeType.Element, Nothing)
                                Dim ds As New DataSet()
                                ds.ReadXml(s)
                                Dim dt As DataTable
                                dt = ds.Tables(0)
                                For Each dr As DataRow In dt.Rows
                                    ' Same case-insensitive test on ImpLocTrasladado as the 3.2
                                    ' overload; TasadeTraslado and Importe are assigned as read
                                    ' from the row.
                                    If dr("ImpLocTrasladado").ToString.ToUpper = "ISH" OrElse dr("ImpLocTrasladado").ToString.ToUpper = "IMPUESTO SOBRE HOSPEDAJE" Then
                                        gMaestraInfo.ISHPorcentaje = dr("TasadeTraslado")
                                        gMaestraInfo.ISHImporte = dr("Importe")
                                    End If
                                Next
                            Next
                        End If
                    End If
                Next
                IndexAny += 1
            End While
        End Sub

        ''' <summary>
        ''' Builds one CLS_gRetencionesInfo per "ISN" local retention across all ImpuestosLocales
        ''' elements; an empty list is returned when none is found.
        ''' </summary>
        Public Function GetRetencionesLocales33(IdComprobante As Integer, Comprobante As cfdv3_3.Comprobante) As List(Of CLS_gRetencionesInfo)
            Try

                Dim retListaLocales = New List(Of CLS_gRetencionesInfo)
                For Each nodeItem As XmlElement In Comprobante.Complemento.Any
                    If nodeItem.Name = "implocal:ImpuestosLocales" Then
                        'Veificar si hay retencionesLocales
                        Dim nodos As XmlElement
                        ' GetElementsByTagName searches all descendants by qualified name, so only
                        ' "implocal:RetencionesLocales" elements are counted.
                        If nodeItem.GetElementsByTagName("implocal:RetencionesLocales").Count > 0 Then
                            ' Every RetencionesLocales element is read.
                            For i As Integer = 0 To nodeItem.GetElementsByTagName("implocal:RetencionesLocales").Count - 1
                            nodos = nodeItem.GetElementsByTagName("implocal:RetencionesLocales").Item(i)
                            Dim s As New XmlTextReader(nodos.OuterXml, XmlNodeType.Element, Nothing)
                            Dim dsT As New DataSet()
                            dsT.ReadXml(s)
                            Dim dt As DataTable

                            ' Tables(0) is read without a count check, so a fragment yielding no
                            ' table throws and is reported through the Catch below.
                            dt = dsT.Tables(0)
                            For Each dr As DataRow In dt.Rows

                                ' Unlike the transfer methods, this match is case-sensitive with
                                ' no ToUpper: "ISN" is kept, while "isn" or any other tax falls to
                                ' the empty Case Else and is skipped.
                                Select Case dr("ImpLocRetenido").ToString
                                    Case "ISN"
                                        Dim retLocales = New CLS_gRetencionesInfo
                                        ' Id is fixed at 0 and IdComprobante comes from the
                                        ' argument, so every row produced in one call shares the
                                        ' same comprobante id.
                                        retLocales.Id = 0
                                        retLocales.IdComprobante = IdComprobante
                                        retLocales.impuesto = "ISN"
                                        ' CDec converts a string value using the current culture's
                                        ' number format, and a missing Importe column makes the
                                        ' indexer throw.
                                        retLocales.importe = CDec(dr("Importe"))
                                        retListaLocales.Add(retLocales)
                                    Case Else

                                End Select


                            Next
                            Next

                        End If

                    End If

                Next

                Return retListaLocales
            Catch ex As Exception
                ' The method name is prefixed to the message so the caller can tell which
                ' extractor failed.
                Throw New Exception($"GetRetencionesLocales33: {ex.Message}")
            End Try
        End Function

        ''' <summary>
        ''' Returns one CLS_gTrasladosInfo per DERSAN transfer tax found in any ImpuestosLocales
        ''' element; other taxes are ignored.
        ''' </summary>
        Public Function GetTrasladosLocales33(IdComprobante As Integer, Comprobante As cfdv3_3.Comprobante) As List(Of CLS_gTrasladosInfo)
            Try

                Dim trasListaLocales = New List(Of CLS_gTrasladosInfo)
                For Each nodeItem As XmlElement In Comprobante.Complemento.Any
                    If nodeItem.Name = "implocal:ImpuestosLocales" Then
                        'Veificar si hay trasladosLocales
                        Dim nodos As XmlElement
                        If nodeItem.GetElementsByTagName("implocal:TrasladosLocales").Count > 0 Then
                            For i As Integer = 0 To nodeItem.GetElementsByTagName("implocal:TrasladosLocales").Count - 1
                                nodos = nodeItem.GetElementsByTagName("implocal:TrasladosLocales").Item(i)
                                Dim s As New XmlTextReader(nodos.OuterXml, XmlNodeType.Element, Nothing)
                                Dim ds As New DataSet()
                                ds.ReadXml(s)
                                Dim dt As DataTable

                                ' Guards against a fragment that produces no table, in which case
                                ' that element contributes nothing instead of throwing.
                                If ds.Tables IsNot Nothing AndAlso ds.Tables.Count > 0 Then
                                    dt = ds.Tables(0)
                                    For Each dr As DataRow In dt.Rows

                                        ' Both the short code and the full name, in any case, are
                                        ' accepted: "Derecho de Saneamiento" upper-cases to
                                        ' "DERECHO DE SANEAMIENTO" and is stored as "DERSAN".
                                        Select Case dr("ImpLocTrasladado").ToString.ToUpper
                                            Case "DERSAN", "DERECHO DE SANEAMIENTO"
                                                Dim trasLocales = New CLS_gTrasladosInfo
                                                trasLocales.Id = 0
                                                trasLocales.IdComprobante = IdComprobante
                                                trasLocales.impuesto = "DERSAN"
                                                ' When the Importe column is missing or DBNull, the
                                                ' entry is still added with importe left at the new
                                                ' object's default.
                                                If dt.Columns.Contains("Importe") AndAlso Not IsDBNull(dr("Importe")) Then

                                                    trasLocales.importe = CDec(dr("Importe"))
                                                End If

                                                trasListaLocales.Add(trasLocales)
                                            Case Else

                                        End Select


                                    Next
                                End If
                            Next
                        End If

                    End If

                Next

                Return trasListaLocales
            Catch ex As Exception
                Throw New Exception($"GetTrasladosLocales33: {ex.Message}")
            End Try
        End Function


        ''' <summary>
        ''' cfdv3_2 counterpart of GetTrasladosLocales33 with the same DERSAN matching, but it reads
        ''' Tables(0) and Importe without the table or column guards.
        ''' </summary>
        Public Function GetTrasladosLocales32(IdComprobante As Integer, Comprobante As cfdv3_2.Comprobante) As List(Of CLS_gTrasladosInfo)
            Try


                Dim trasListaLocales = New List(Of CLS_gTrasladosInfo)
                For Each nodeItem As XmlElement In Comprobante.Complemento.Any
                    If nodeItem.Name = "implocal:ImpuestosLocales" Then
                        'Veificar si hay trasladosLocales
                        Dim nodos As XmlElement
                        If nodeItem.GetElementsByTagName("implocal:TrasladosLocales").Count > 0 Then
                            For i As Integer = 0 To nodeItem.GetElementsByTagName("implocal:TrasladosLocales").Count - 1
                                nodos = nodeItem.GetElementsByTagName("implocal:TrasladosLocales").Item(i)
                                Dim s As New XmlTextReader(nodos.OuterXml, XmlNodeType.Element, Nothing)
                                Dim ds As New DataSet()
                                ds.ReadXml(s)
                                Dim dt As DataTable
                                dt = ds.Tables(0)
                                For Each dr As DataRow In dt.Rows

                                    Select Case dr("ImpLocTrasladado").ToString.ToUpper
                                        Case "DERSAN", "DERECHO DE SANEAMIENTO"
                                            Dim trasLocales = New CLS_gTrasladosInfo
                                            trasLocales.Id = 0
                                            trasLocales.IdComprobante = IdComprobante
                                            trasLocales.impuesto = "DERSAN"

                                            ' A missing or DBNull Importe makes CDec or the
                                            ' indexer throw, which aborts the whole extraction
                                            ' through the Catch below.
                                            trasLocales.importe = CDec(dr("Importe"))
                                            trasListaLocales.Add(trasLocales)
                                        Case Else

                                    End Select


                                Next
                            Next
                        End If

                    End If

                Next

                Return trasListaLocales

            Catch ex As Exception
                ' As in the other extractors, the method name prefixes the message of the wrapped
                ' exception.
                Throw New Exception($"GetTrasladosLocales32: {ex.Message}")
            End Try
        End Function

        ''' <summary>
        ''' Shared, so it needs no instance state; it parses the whole ImpuestosLocales element into
        ''' one DataSet whose nested TrasladosLocales and RetencionesLocales children become
        ''' separate tables.
        ''' </summary>
        Public Shared Function SetImpuestosLocales(IdComprobante As Integer, Comprobante As List(Of XmlElement)) As CLS_ImpuestosLocalesInfo
            Try

                ' Stays Nothing when no "implocal:ImpuestosLocales" element is in the list or its
                ' DataSet has no ImpuestosLocales table, so callers must handle a Nothing result.
                Dim ImpuestosLocalesObj As CLS_ImpuestosLocalesInfo = Nothing
                For Each nodeItem As XmlElement In Comprobante

                    If nodeItem.Name = "implocal:ImpuestosLocales" Then
                        Dim sr As New XmlTextReader(nodeItem.OuterXml, XmlNodeType.Element, Nothing)
                        Dim ds As New DataSet()
                        ds.ReadXml(sr)

                        '---------------------------------------------------
                        'ImpuestosLocales
                        '---------------------------------------------------
                        If ds.Tables.Contains("ImpuestosLocales") Then


                            ' A new object is created per matching element, so if the list holds
                            ' several ImpuestosLocales elements only the last one's data is
                            ' returned.
                            ImpuestosLocalesObj = New CLS_ImpuestosLocalesInfo
                            For Each dr As DataRow In ds.Tables("ImpuestosLocales").Rows

                                ' Totals go through ToString and Convert.ToSingle, which uses the
                                ' current culture and keeps about seven significant digits, for
                                ' example 1234567.89 becomes 1234568.
                                ImpuestosLocalesObj.TotaldeRetenciones = Convert.ToSingle(dr("TotaldeRetenciones").ToString)
                                ImpuestosLocalesObj.TotaldeTraslados = Convert.ToSingle(dr("TotaldeTraslados").ToString)
                                ImpuestosLocalesObj.Version = dr("Version").ToString
                                ImpuestosLocalesObj.IdComprobante = IdComprobante

                            Next
                            '---------------------------------------------------
                            'TrasladosLocales
                            '---------------------------------------------------
                            If ds.Tables.Contains("TrasladosLocales") Then
                                ' Created only when the table exists; otherwise TrasladoLocales is
                                ' left as the new object has it.
                                ImpuestosLocalesObj.TrasladoLocales = New List(Of CLS_TrasladosLocalesInfo)
                                For Each dr As DataRow In ds.Tables("TrasladosLocales").Rows
                                    Dim trasObj = New CLS_TrasladosLocalesInfo
                                    ' Convert.ToSingle is applied to the raw cell value, so a
                                    ' DBNull Importe or TasadeTraslado throws and fails the whole
                                    ' call.
                                    trasObj.Importe = Convert.ToSingle(dr("Importe"))
                                    trasObj.TasadeTraslado = Convert.ToSingle(dr("TasadeTraslado"))
                                    trasObj.ImpLocTrasladado = dr("ImpLocTrasladado").ToString
                                    trasObj.IdComprobante = IdComprobante
                                    ImpuestosLocalesObj.TrasladoLocales.Add(trasObj)

                                Next
                            End If


                            '---------------------------------------------------
                            'RetencionesLocales
                            '---------------------------------------------------
                            If ds.Tables.Contains("RetencionesLocales") Then
                                ' Like the transfer list, RetencionesLocales is created only when
                                ' that table was inferred from the element.
                                ImpuestosLocalesObj.RetencionesLocales = New List(Of CLS_RetencionesLocalesInfo)
                                For Each dr As DataRow In ds.Tables("RetencionesLocales").Rows
                                    Dim RetObj = New CLS_RetencionesLocalesInfo
                                    ' Each retention row needs Importe, TasadeRetencion and
                                    ' ImpLocRetenido columns; a missing column or DBNull value
                                    ' throws.
                                    RetObj.Importe = Convert.ToSingle(dr("Importe"))
                                    RetObj.TasadeRetencion = Convert.ToSingle(dr("TasadeRetencion"))
                                    RetObj.ImpLocRetenido = dr("ImpLocRetenido").ToString
                                    RetObj.IdComprobante = IdComprobante
                                    ImpuestosLocalesObj.RetencionesLocales.Add(RetObj)

                                Next

                            End If

                        End If

                    End If
                Next

                Return ImpuestosLocalesObj
            Catch ex As Exception
                ' Interpolating ex rather than ex.Message puts the inner exception's type, message
                ' and stack trace text into the new message.
                Throw New Exception($"SetImpuestosLocales: {ex}")
            End Try

        End Function


#End Region

    End Class
End Namespace
