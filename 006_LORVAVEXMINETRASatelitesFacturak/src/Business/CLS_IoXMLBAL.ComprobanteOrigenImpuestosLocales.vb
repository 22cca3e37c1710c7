' Classifies CFDI comprobantes of versions 2.2, 3.2 and 3.3 by the company's role in them, and
' extracts local-tax data from the implocal:ImpuestosLocales complement. The GetComprobanteOrigen
' overloads run two private RFC checks, one on the issuer and one on the receiver. Each check
' matches against a company list and then against FacturakInfo, and ActualDataSet decides whether
' the comprobante counts as payroll. The tax methods walk the complement's raw XmlElement list and
' reload the matching element into a DataSet so its attributes become columns. They then copy
' selected rows into gMaestraInfo or into new info objects. Instance members CompanyList,
' FacturakInfo and ActualDataSet must be populated before the instance methods run;
' SetImpuestosLocales is Shared and uses none of them.
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports System.Xml
Imports System.Xml.Schema
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity

Namespace Business
Partial Public Class CLS_IoXMLBAL

    ''' <summary>
    ''' Returns "Recibos de Nómina", "Clientes" or "Proveedores" for a 3.3 comprobante, or throws
    ''' when neither party's RFC belongs to a configured company.
    ''' </summary>
    Public Function GetComprobanteOrigen3_3(Comprobante As cfdv3_3.Comprobante) As String
        Try
            ' Both checks are evaluated before any branch, so each call may load the company list
            ' twice when CompanyList is Nothing.
            Dim IsFacturak As Boolean = Me.IsFactrua3_3(Comprobante)
            Dim IsValidaNet As Boolean = Me.IsValidaNet3_3(Comprobante)

            ' Payroll takes precedence over both roles. A comprobante where either party matches
            ' is labelled payroll whenever ActualDataSet holds a non-empty "Nomina" table,
            ' whatever its RFCs.
            If (IsFacturak Or IsValidaNet) AndAlso ActualDataSet IsNot Nothing AndAlso ActualDataSet.Tables.Contains("Nomina") AndAlso ActualDataSet.Tables("Nomina").Rows.Count > 0 Then
                Return "Recibos de Nómina"
            ElseIf IsFacturak Then
                Return "Clientes"
            ElseIf IsValidaNet Then
                Return "Proveedores"
            Else
                ' Reached only when neither the issuer nor the receiver RFC matched.
                Throw New Exception("Este comprobante no fue emitido por, ni para esta empresa.")
            End If
        Catch ex As Exception
            ' Every failure, including the rejection above and errors from the RFC checks, reaches
            ' the caller as a new plain Exception carrying only the message text.
            Throw New Exception(ex.Message)
        End Try
    End Function


    ''' <summary>
    ''' Same decision as the 3.3 overload, using the 3.2 checks that read the lowercase rfc
    ''' property.
    ''' </summary>
    Public Function GetComprobanteOrigen(Comprobante As cfdv3_2.Comprobante) As String
        Try
            Dim IsFacturak As Boolean = Me.IsFactrua(Comprobante)
            Dim IsValidaNet As Boolean = Me.IsValidaNet(Comprobante)

            If (IsFacturak Or IsValidaNet) AndAlso ActualDataSet IsNot Nothing AndAlso ActualDataSet.Tables.Contains("Nomina") AndAlso ActualDataSet.Tables("Nomina").Rows.Count > 0 Then
                Return "Recibos de Nómina"
            ElseIf IsFacturak Then
                Return "Clientes"
            ElseIf IsValidaNet Then
                Return "Proveedores"
            Else
                Throw New Exception("Este comprobante no fue emitido por, ni para esta empresa.")
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Same decision for 2.2. Its checks ignore CompanyList and load the company list through
    ''' CLS_ComConBAL on every call.
    ''' </summary>
    Public Function GetComprobanteOrigen2_2(Comprobante As cfdv2_2.Comprobante) As String
        Try
            Dim IsFacturak As Boolean = Me.IsFactrua2_2(Comprobante)
            Dim IsValidaNet As Boolean = Me.IsValidaNet2_2(Comprobante)

            If (IsFacturak Or IsValidaNet) AndAlso ActualDataSet IsNot Nothing AndAlso ActualDataSet.Tables.Contains("Nomina") AndAlso ActualDataSet.Tables("Nomina").Rows.Count > 0 Then
                Return "Recibos de Nómina"
            ElseIf IsFacturak Then
                Return "Clientes"
            ElseIf IsValidaNet Then
                Return "Proveedores"
            Else
                Throw New Exception("Este comprobante no fue emitido por, ni para esta empresa.")
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' True when the 3.2 issuer RFC equals the RFC of any configured company or of FacturakInfo.
    ''' The list is searched first and returns on the first hit.
    ''' </summary>
    Private Function IsFactrua(Comprobante As cfdv3_2.Comprobante) As Boolean
        Dim balCC As LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_ComConBAL = New CLS_ComConBAL
        Dim CompaniesCollectionInfo As List(Of CLS_CompConInfo) = New List(Of CLS_CompConInfo)

        ' A non-null CompanyList is used as is. Otherwise the list is fetched and the result is
        ' not stored, so the next call fetches it again.
        CompaniesCollectionInfo = If(Me.CompanyList IsNot Nothing, Me.CompanyList, balCC.GetEntityObjects)
        If CompaniesCollectionInfo IsNot Nothing Then
            For Each ccInfo As CLS_CompConInfo In CompaniesCollectionInfo
                ' String.Compare with no options is case-sensitive, and Trim only removes outer
                ' whitespace. " ABC " matches "ABC", but "abc" does not.
                If String.Compare(ccInfo.RFC.Trim, Comprobante.Emisor.rfc.Trim) = 0 Then
                    Return True
                End If
            Next
        End If
        ' Fallback reached when the list is Nothing, empty or has no match. FacturakInfo and its
        ' Rfc must be non-null here.
        If String.Compare(Me.FacturakInfo.Rfc.Trim, Comprobante.Emisor.rfc.Trim) = 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Issuer check for 2.2. The company list always comes from CLS_ComConBAL, even when
    ''' CompanyList is set.
    ''' </summary>
    Private Function IsFactrua2_2(Comprobante As cfdv2_2.Comprobante) As Boolean
        Dim balCC As CLS_ComConBAL = New CLS_ComConBAL
        Dim CompaniesCollectionInfo As List(Of CLS_CompConInfo) = New List(Of CLS_CompConInfo)

        CompaniesCollectionInfo = balCC.GetEntityObjects
        If CompaniesCollectionInfo IsNot Nothing Then
            For Each ccInfo As CLS_CompConInfo In CompaniesCollectionInfo
                If String.Compare(ccInfo.RFC.Trim, Comprobante.Emisor.rfc.Trim) = 0 Then
                    Return True
                End If
            Next
        End If
        If String.Compare(Me.FacturakInfo.Rfc.Trim, Comprobante.Emisor.rfc.Trim) = 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Issuer check for 3.3, reading the capitalised Rfc property. The list source and matching
    ''' rules are the same as the 3.2 version.
    ''' </summary>
    Private Function IsFactrua3_3(Comprobante As cfdv3_3.Comprobante) As Boolean
        Dim balCC As LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_ComConBAL = New CLS_ComConBAL
        Dim CompaniesCollectionInfo As List(Of CLS_CompConInfo) = New List(Of CLS_CompConInfo)

        CompaniesCollectionInfo = If(Me.CompanyList IsNot Nothing, Me.CompanyList, balCC.GetEntityObjects)
        If CompaniesCollectionInfo IsNot Nothing Then
            For Each ccInfo As CLS_CompConInfo In CompaniesCollectionInfo
                If String.Compare(ccInfo.RFC.Trim, Comprobante.Emisor.Rfc.Trim) = 0 Then
                    Return True
                End If
            Next
        End If
        If String.Compare(Me.FacturakInfo.Rfc.Trim, Comprobante.Emisor.Rfc.Trim) = 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Receiver counterpart of IsFactrua for 3.2. It compares Receptor.rfc against the same company
    ''' list and then FacturakInfo.
    ''' </summary>
    Private Function IsValidaNet(Comprobante As cfdv3_2.Comprobante) As Boolean
        Dim balCC As LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_ComConBAL = New CLS_ComConBAL
        Dim CompaniesCollectionInfo As List(Of CLS_CompConInfo) = New List(Of CLS_CompConInfo)

        CompaniesCollectionInfo = If(Me.CompanyList IsNot Nothing, Me.CompanyList, balCC.GetEntityObjects)
        If CompaniesCollectionInfo IsNot Nothing Then
            For Each ccInfo As CLS_CompConInfo In CompaniesCollectionInfo
                If String.Compare(ccInfo.RFC.Trim, Comprobante.Receptor.rfc.Trim) = 0 Then
                    Return True
                End If
            Next
        End If
        If String.Compare(Me.FacturakInfo.Rfc.Trim, Comprobante.Receptor.rfc.Trim) = 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Receiver check for 2.2. Like IsFactrua2_2, it always reloads the company list.
    ''' </summary>
    Private Function IsValidaNet2_2(Comprobante As cfdv2_2.Comprobante) As Boolean
        Dim balCC As CLS_ComConBAL = New CLS_ComConBAL
        Dim CompaniesCollectionInfo As List(Of CLS_CompConInfo) = New List(Of CLS_CompConInfo)

        CompaniesCollectionInfo = balCC.GetEntityObjects
        If CompaniesCollectionInfo IsNot Nothing Then
            For Each ccInfo As CLS_CompConInfo In CompaniesCollectionInfo
                If String.Compare(ccInfo.RFC.Trim, Comprobante.Receptor.rfc.Trim) = 0 Then
                    Return True
                End If
            Next
        End If
        If String.Compare(Me.FacturakInfo.Rfc.Trim, Comprobante.Receptor.rfc.Trim) = 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Receiver check for 3.3, reading Receptor.Rfc.
    ''' </summary>
    Private Function IsValidaNet3_3(Comprobante As cfdv3_3.Comprobante) As Boolean
        Dim balCC As LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_ComConBAL = New CLS_ComConBAL
        Dim CompaniesCollectionInfo As List(Of CLS_CompConInfo) = New List(Of CLS_CompConInfo)

        CompaniesCollectionInfo = If(Me.CompanyList IsNot Nothing, Me.CompanyList, balCC.GetEntityObjects)
        If CompaniesCollectionInfo IsNot Nothing Then
            For Each ccInfo As CLS_CompConInfo In CompaniesCollectionInfo
                If String.Compare(ccInfo.RFC.Trim, Comprobante.Receptor.Rfc.Trim) = 0 Then
                    Return True
                End If
            Next
        End If
        If String.Compare(Me.FacturakInfo.Rfc.Trim, Comprobante.Receptor.Rfc.Trim) = 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Copies the rate and amount of a hotel-tax (ISH) local transfer from a 3.2 complement into
    ''' gMaestraInfo. Complemento and its Any list must be non-null, because nothing here catches
    ''' the resulting exception.
    ''' </summary>
    Public Sub SetImpuestoISH(ByRef gMaestraInfo As CLS_gMaestraInfo, Comprobante As cfdv3_2.Comprobante)
        ' The counter i is not read in the body. The inner scan runs Count + 1 times and writes
        ' the same values on each pass, so the final fields come from the last ISH row found.
        For i As Integer = 0 To Comprobante.Complemento.Any.Count
            For Each xmlElementItem As XmlElement In Comprobante.Complemento.Any
                ' Name is the qualified name, so only elements written with the exact prefix
                ' "implocal" are considered. GetElementsByTagName matches the same way.
                If xmlElementItem.Name = "implocal:ImpuestosLocales" AndAlso xmlElementItem.GetElementsByTagName("implocal:TrasladosLocales").Count > 0 Then
                    ' As in the 3.3 overload, every TrasladosLocales element is read.
                    For k As Integer = 0 To xmlElementItem.GetElementsByTagName("implocal:TrasladosLocales").Count - 1
                    Dim ununods As XmlNode = xmlElementItem.GetElementsByTagName("implocal:TrasladosLocales").Item(k)
                    ' The reader parses the element's OuterXml as a standalone fragment. ReadXml
                    ' then infers one table whose columns are the element's attributes, holding a
                    ' single row.
                    Dim xmlReader As XmlTextReader = New XmlTextReader(ununods.OuterXml, XmlNodeType.Element, Nothing)
                    Dim trasladosDs As DataSet = New DataSet()
                    trasladosDs.ReadXml(xmlReader)
                    ' Tables(0) is that inferred table. If the element lacks an ImpLocTrasladado,
                    ' TasadeTraslado or Importe attribute, the column lookup below throws.
                    Dim TrasladosDt As DataTable = trasladosDs.Tables(0)
                    For Each rowItem As DataRow In TrasladosDt.Rows
                        ' ToUpper makes the match case-insensitive: "ish" and "Impuesto sobre
                        ' hospedaje" are both accepted.
                        If rowItem("ImpLocTrasladado").ToString.ToUpper = "ISH" OrElse rowItem("ImpLocTrasladado").ToString.ToUpper = "IMPUESTO SOBRE HOSPEDAJE" Then
                            'ISH
                            gMaestraInfo.ISHPorcentaje = rowItem("TasadeTraslado")
                            ' Each later match overwrites the earlier one. When no ISH row exists,
                            ' gMaestraInfo keeps whatever values it already had.
                            gMaestraInfo.ISHImporte = rowItem("Importe")
                        End If
                    Next
                    Next
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' 3.3 version of SetImpuestoISH, with identical scanning and overwrite behaviour.
    ''' </summary>
    Public Sub SetImpuestoISH(ByRef gMaestraInfo As CLS_gMaestraInfo, Comprobante As cfdv3_3.Comprobante)
        For i As Integer = 0 To Comprobante.Complemento.Any.Count
            For Each xmlElementItem As XmlElement In Comprobante.Complemento.Any
                If xmlElementItem.Name = "implocal:ImpuestosLocales" AndAlso xmlElementItem.GetElementsByTagName("implocal:TrasladosLocales").Count > 0 Then
                    For k As Integer = 0 To xmlElementItem.GetElementsByTagName("implocal:TrasladosLocales").Count - 1
                        Dim ununods As XmlNode = xmlElementItem.GetElementsByTagName("implocal:TrasladosLocales").Item(k)
                        Dim xmlReader As XmlTextReader = New XmlTextReader(ununods.OuterXml, XmlNodeType.Element, Nothing)
                        Dim trasladosDs As DataSet = New DataSet()
                        trasladosDs.ReadXml(xmlReader)
                        Dim TrasladosDt As DataTable = trasladosDs.Tables(0)
                        For Each rowItem As DataRow In TrasladosDt.Rows
                            If rowItem("ImpLocTrasladado").ToString.ToUpper = "ISH" OrElse rowItem("ImpLocTrasladado").ToString.ToUpper = "IMPUESTO SOBRE HOSPEDAJE" Then
                                'ISH
                                gMaestraInfo.ISHPorcentaje = rowItem("TasadeTraslado")
                                gMaestraInfo.ISHImporte = rowItem("Importe")
                            End If
                        Next
                    Next
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Builds one CLS_gRetencionesInfo for every "ISN" local withholding found in the 3.3
    ''' complement. All other withheld taxes are skipped.
    ''' </summary>
    Public Function GetRetencionesLocales33(IdComprobante As Integer, Comprobante As cfdv3_3.Comprobante) As List(Of CLS_gRetencionesInfo)
        Try
            Dim returnCollectionLocal As List(Of CLS_gRetencionesInfo) = New List(Of CLS_gRetencionesInfo)()

            For Each implocalItem As XmlElement In Comprobante.Complemento.Any
                If implocalItem.Name = "implocal:ImpuestosLocales" AndAlso implocalItem.GetElementsByTagName("implocal:RetencionesLocales").Count > 0 Then
                    ' Every RetencionesLocales element is read.
                    For k As Integer = 0 To implocalItem.GetElementsByTagName("implocal:RetencionesLocales").Count - 1
                    Dim implocalNode As XmlNode = implocalItem.GetElementsByTagName("implocal:RetencionesLocales").Item(k)
                    Dim xmlReader As XmlTextReader = New XmlTextReader(implocalNode.OuterXml, XmlNodeType.Element, Nothing)
                    Dim implocalDs As DataSet = New DataSet()
                    implocalDs.ReadXml(xmlReader)
                    Dim implocalDt As DataTable = implocalDs.Tables(0)
                    For Each dr As DataRow In implocalDt.Rows
                        ' Unlike the transfer methods, this match has no ToUpper, so only the
                        ' exact text "ISN" is collected; "isn" is ignored.
                        Select Case dr("ImpLocRetenido").ToString()
                            Case "ISN"
                                Dim infoImplocal As CLS_gRetencionesInfo = New CLS_gRetencionesInfo()
                                infoImplocal.Id = 0
                                infoImplocal.IdComprobante = IdComprobante
                                infoImplocal.impuesto = "ISN"
                                ' Inferred DataSet columns hold text, so CType parses the value:
                                ' "150.00" becomes 150.00D. Text that is non-numeric, empty or
                                ' missing makes the whole call fail.
                                infoImplocal.importe = CType(dr("Importe"), Decimal)
                                returnCollectionLocal.Add(infoImplocal)
                        End Select
                    Next
                    Next
                End If
            Next
            ' The list is empty, not Nothing, when the complement has no RetencionesLocales.
            Return returnCollectionLocal
        Catch ex As Exception
            ' The method name is prefixed to the message so the caller can tell which extractor
            ' failed.
            Throw New Exception($"GetRetencionesLocales33: {ex.Message}")
        End Try
    End Function

    ''' <summary>
    ''' Collects sanitation-fee (DERSAN) local transfers from a 3.3 complement as CLS_gTrasladosInfo
    ''' rows. This version tolerates a missing table or a missing Importe.
    ''' </summary>
    Public Function GetTrasladosLocales33(IdComprobante As Integer, Comprobante As cfdv3_3.Comprobante) As List(Of CLS_gTrasladosInfo)
        Dim returnCollectionLocal As List(Of CLS_gTrasladosInfo) = New List(Of CLS_gTrasladosInfo)()

        Try
            For Each implocalItem As XmlElement In Comprobante.Complemento.Any
                If implocalItem.Name = "implocal:ImpuestosLocales" AndAlso implocalItem.GetElementsByTagName("implocal:TrasladosLocales").Count > 0 Then
                    For k As Integer = 0 To implocalItem.GetElementsByTagName("implocal:TrasladosLocales").Count - 1
                        Dim implocalNode As XmlNode = implocalItem.GetElementsByTagName("implocal:TrasladosLocales").Item(k)
                        Dim xmlReader As XmlTextReader = New XmlTextReader(implocalNode.OuterXml, XmlNodeType.Element, Nothing)
                        Dim implocalDs As DataSet = New DataSet()
                        implocalDs.ReadXml(xmlReader)
                        ' Skips an element from which ReadXml inferred no table, instead of
                        ' failing on Tables(0).
                        If implocalDs.Tables IsNot Nothing AndAlso implocalDs.Tables.Count > 0 Then
                            Dim implocalDt As DataTable = implocalDs.Tables(0)
                            For Each dr As DataRow In implocalDt.Rows
                                ' Both spellings are stored under the single label "DERSAN", so
                                ' "Derecho de Saneamiento" and "dersan" produce identical rows.
                                Select Case dr("ImpLocTrasladado").ToString().ToUpper()
                                    Case "DERSAN", "DERECHO DE SANEAMIENTO"
                                        Dim infoImplocal As CLS_gTrasladosInfo = New CLS_gTrasladosInfo()
                                        infoImplocal.Id = 0
                                        infoImplocal.IdComprobante = IdComprobante
                                        infoImplocal.impuesto = "DERSAN"
                                        ' Without an Importe attribute, or with a null value, the
                                        ' row is still added and importe keeps its default.
                                        If implocalDt.Columns.Contains("Importe") AndAlso Not IsDBNull(dr("Importe")) Then
                                            infoImplocal.importe = CType(dr("Importe"), Decimal)
                                        End If
                                        returnCollectionLocal.Add(infoImplocal)
                                End Select
                            Next
                        End If
                    Next
                End If
            Next
            Return returnCollectionLocal
        Catch ex As Exception
            Throw New Exception($"GetTrasladosLocales33: {ex.Message}")
        End Try
    End Function

    ''' <summary>
    ''' 3.2 counterpart of GetTrasladosLocales33, without its guards. A missing table or Importe
    ''' column makes the call throw with the "GetTrasladosLocales32:" prefix.
    ''' </summary>
    Public Function GetTrasladosLocales32(IdComprobante As Integer, Comprobante As cfdv3_2.Comprobante) As List(Of CLS_gTrasladosInfo)
        Dim returnCollectionLocal As List(Of CLS_gTrasladosInfo) = New List(Of CLS_gTrasladosInfo)()
        Try
            For Each implocalItem As XmlElement In Comprobante.Complemento.Any
                If implocalItem.Name = "implocal:ImpuestosLocales" AndAlso implocalItem.GetElementsByTagName("implocal:TrasladosLocales").Count > 0 Then
                    For k As Integer = 0 To implocalItem.GetElementsByTagName("implocal:TrasladosLocales").Count - 1
                        Dim implocalNode As XmlNode = implocalItem.GetElementsByTagName("implocal:TrasladosLocales").Item(k)
                        Dim xmlReader As XmlTextReader = New XmlTextReader(implocalNode.OuterXml, XmlNodeType.Element, Nothing)
                        Dim implocalDs As DataSet = New DataSet()
                        implocalDs.ReadXml(xmlReader)
                        ' Throws when ReadXml inferred no table from the element.
                        Dim implocalDt As DataTable = implocalDs.Tables(0)
                        For Each dr As DataRow In implocalDt.Rows
                            Select Case dr("ImpLocTrasladado").ToString().ToUpper()
                                Case "DERSAN", "DERECHO DE SANEAMIENTO"
                                    Dim infoImplocal As CLS_gTrasladosInfo = New CLS_gTrasladosInfo()
                                    infoImplocal.Id = 0
                                    infoImplocal.IdComprobante = IdComprobante
                                    infoImplocal.impuesto = "DERSAN"
                                    ' An empty or non-numeric Importe fails here rather than being
                                    ' skipped.
                                    infoImplocal.importe = CType(dr("Importe"), Decimal)
                                    returnCollectionLocal.Add(infoImplocal)
                            End Select
                        Next
                    Next
                End If
            Next
            Return returnCollectionLocal
        Catch ex As Exception
            Throw New Exception($"GetTrasladosLocales32: {ex.Message}")
        End Try
    End Function

    ''' <summary>
    ''' Maps a whole implocal:ImpuestosLocales element into a CLS_ImpuestosLocalesInfo with its
    ''' lists of transfer and withholding entries. It takes the complement's element list directly
    ''' and uses no instance state.
    ''' </summary>
    Public Shared Function SetImpuestosLocales(IdComprobante As Integer, Comprobante As List(Of XmlElement)) As EntityObjects.Complementos.CLS_ImpuestosLocalesInfo
        Try
            Dim xmlReader As XmlTextReader
            Dim implocalDs As DataSet
            Dim returnImpLocInfo As EntityObjects.Complementos.CLS_ImpuestosLocalesInfo
            Dim infoImplocal As EntityObjects.Complementos.CLS_TrasladosLocalesInfo
            Dim infoRetLocal As EntityObjects.Complementos.CLS_RetencionesLocalesInfo

            For Each implocalItem As XmlElement In Comprobante
                ' Each matching element builds a new result object. When several are present, only
                ' the last one is returned.
                If implocalItem.Name = "implocal:ImpuestosLocales" Then
                    xmlReader = New XmlTextReader(implocalItem.OuterXml, XmlNodeType.Element, Nothing)
                    implocalDs = New DataSet()
                    ' Reading the whole element makes ReadXml infer related tables:
                    ' ImpuestosLocales from the root's attributes, plus TrasladosLocales and
                    ' RetencionesLocales, one row per child element.
                    implocalDs.ReadXml(xmlReader)
                    If implocalDs.Tables.Contains("ImpuestosLocales") Then
                        returnImpLocInfo = New EntityObjects.Complementos.CLS_ImpuestosLocalesInfo()
                        ' The root table holds one row per ImpuestosLocales element, so the loop
                        ' just copies that row's totals, version and the caller's IdComprobante.
                        For Each dr As DataRow In implocalDs.Tables("ImpuestosLocales").Rows
                            ' Totals are parsed from text into Single: "1234.56" becomes 1234.56F,
                            ' which keeps only about seven significant digits. Empty text throws.
                            returnImpLocInfo.TotaldeRetenciones = System.Convert.ToSingle(dr("TotaldeRetenciones").ToString())
                            returnImpLocInfo.TotaldeTraslados = System.Convert.ToSingle(dr("TotaldeTraslados").ToString())
                            returnImpLocInfo.Version = dr("Version").ToString()
                            returnImpLocInfo.IdComprobante = IdComprobante
                        Next
                        ' TrasladoLocales stays Nothing, not an empty list, when the element has
                        ' no TrasladosLocales children.
                        If implocalDs.Tables.Contains("TrasladosLocales") Then
                            returnImpLocInfo.TrasladoLocales = New List(Of EntityObjects.Complementos.CLS_TrasladosLocalesInfo)()
                            For Each dr As DataRow In implocalDs.Tables("TrasladosLocales").Rows
                                infoImplocal = New EntityObjects.Complementos.CLS_TrasladosLocalesInfo()
                                ' Each child's attributes are converted to Single and its tax name
                                ' is copied verbatim, without the label normalisation used by the
                                ' other extractors.
                                infoImplocal.Importe = System.Convert.ToSingle(dr("Importe"))
                                infoImplocal.TasadeTraslado = System.Convert.ToSingle(dr("TasadeTraslado"))
                                infoImplocal.ImpLocTrasladado = dr("ImpLocTrasladado").ToString()
                                infoImplocal.IdComprobante = IdComprobante
                                returnImpLocInfo.TrasladoLocales.Add(infoImplocal)
                            Next
                        End If
                        ' RetencionesLocales is also left Nothing when there are no
                        ' RetencionesLocales children.
                        If implocalDs.Tables.Contains("RetencionesLocales") Then
                            returnImpLocInfo.RetencionesLocales = New List(Of EntityObjects.Complementos.CLS_RetencionesLocalesInfo)()
                            For Each dr As DataRow In implocalDs.Tables("RetencionesLocales").Rows
                                infoRetLocal = New EntityObjects.Complementos.CLS_RetencionesLocalesInfo()
                                infoRetLocal.Importe = System.Convert.ToSingle(dr("Importe"))
                                infoRetLocal.TasadeRetencion = System.Convert.ToSingle(dr("TasadeRetencion"))
                                infoRetLocal.ImpLocRetenido = dr("ImpLocRetenido").ToString()
                                infoRetLocal.IdComprobante = IdComprobante
                                returnImpLocInfo.RetencionesLocales.Add(infoRetLocal)
                            Next
                        End If
                    End If
                End If
            Next
            ' Returns Nothing when the list contains no implocal:ImpuestosLocales element, or when
            ' ReadXml inferred no ImpuestosLocales table.
            Return returnImpLocInfo
        Catch ex As Exception
            ' Unlike the other extractors, this wraps the full exception text, including its type
            ' and stack trace, not just the message.
            Throw New Exception($"SetImpuestosLocales: {ex}")
        End Try
    End Function
End Class
End Namespace
