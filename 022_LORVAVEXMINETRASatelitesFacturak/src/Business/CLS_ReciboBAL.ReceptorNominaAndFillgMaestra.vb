Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.Interface
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports itextsharp.text.pdf
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace Business
Partial Public Class CLS_ReciboBAL

#Region "<Miembros de CLS_ReciboBAL>"

#End Region

#Region "<Metodos de CLS_ReciboBAL>"

#Region "<Metodos Nuevos ver3.3>"

    ''' <summary>
    ''' Walks every element in Any and fills one entity from three shapes: a descendant
    ''' nomina12:Receptor, a descendant nomina12:Emisor, or an element itself named nomina:Nomina.
    ''' Each match builds a fresh Receptor or Emisor, so a later element in the list replaces what
    ''' an earlier one set.
    ''' </summary>
    Public Function CreateReceptorNominaObject(ByVal Any As List(Of Xml.XmlElement)) As CFDLib.Entities.Complementos.Nomina12.NominaEntity
        Try
            Dim Nomina As New CFDLib.Entities.Complementos.Nomina12.NominaEntity
            With Nomina
                ' With Any Nothing or empty, none of the assignments run and the bare new entity
                ' is returned.
                If Any IsNot Nothing AndAlso Any.Count > 0 Then

                    For Each myXml As Xml.XmlElement In Any

                        ' GetElementsByTagName matches the qualified name literally, so the same
                        ' element written with a different namespace prefix is not found.
                        If myXml.GetElementsByTagName("nomina12:Receptor").Count > 0 Then
                            .Receptor = New CFDLib.Entities.Complementos.Nomina12.ReceptorEntity
                            Dim nodo As Xml.XmlNode = myXml.GetElementsByTagName("nomina12:Receptor").Item(0)
                            ' Only the first Receptor is read. ReadXml infers a schema from the
                            ' fragment: the element's attributes become columns of its own table,
                            ' and child elements such as SubContratacion become separate tables.
                            Dim XmlReceptor1 As New Xml.XmlTextReader(nodo.OuterXml, Xml.XmlNodeType.Element, Nothing)
                            Dim DsReceptor As New System.Data.DataSet
                            DsReceptor.ReadXml(XmlReceptor1)

                            Dim Receptore As New System.Data.DataTable
                            ' Tables(0) is the table inferred for the Receptor element itself,
                            ' replacing the empty table created on the previous line.
                            Receptore = DsReceptor.Tables(0)
                            ' An optional attribute that is absent gets no column, so each
                            ' Contains check prevents indexing a missing column. Inferred columns
                            ' hold strings that are converted implicitly to each property's type.
                            ' There is normally one row; if there were more, later rows would
                            ' overwrite earlier values.
                            For Each emisorRow As System.Data.DataRow In Receptore.Rows
                                If Receptore.Columns.Contains("ClaveEntFed") Then .Receptor.ClaveEntFed = emisorRow("ClaveEntFed")
                                If Receptore.Columns.Contains("SalarioDiarioIntegrado") Then .Receptor.SalarioDiarioIntegrado = emisorRow("SalarioDiarioIntegrado")
                                If Receptore.Columns.Contains("SalarioBaseCotApor") Then .Receptor.SalarioBaseCotApor = emisorRow("SalarioBaseCotApor")
                                If Receptore.Columns.Contains("Banco") Then .Receptor.Banco = emisorRow("Banco")
                                If Receptore.Columns.Contains("PeriodicidadPago") Then .Receptor.PeriodicidadPago = emisorRow("PeriodicidadPago")
                                If Receptore.Columns.Contains("RiesgoPuesto") Then .Receptor.RiesgoPuesto = emisorRow("RiesgoPuesto")
                                If Receptore.Columns.Contains("Puesto") Then .Receptor.Puesto = emisorRow("Puesto")
                                If Receptore.Columns.Contains("Departamento") Then .Receptor.Departamento = emisorRow("Departamento")
                                If Receptore.Columns.Contains("NumEmpleado") Then .Receptor.NumEmpleado = emisorRow("NumEmpleado")
                                If Receptore.Columns.Contains("TipoRegimen") Then .Receptor.TipoRegimen = emisorRow("TipoRegimen")
                                If Receptore.Columns.Contains("TipoJornada") Then .Receptor.TipoJornada = emisorRow("TipoJornada")
                                If Receptore.Columns.Contains("Sindicalizado") Then .Receptor.Sindicalizado = emisorRow("Sindicalizado")
                                If Receptore.Columns.Contains("TipoContrato") Then .Receptor.TipoContrato = emisorRow("TipoContrato")
                                ' This branch reads the attribute spelled with "ü"; the
                                ' nomina:Nomina branch below reads "Antiguedad" into the same
                                ' property.
                                If Receptore.Columns.Contains("Antigüedad") Then .Receptor.Antigüedad = emisorRow("Antigüedad")
                                If Receptore.Columns.Contains("FechaInicioRelLaboral") Then .Receptor.FechaInicioRelLaboral = emisorRow("FechaInicioRelLaboral")
                                If Receptore.Columns.Contains("NumSeguridadSocial") Then .Receptor.NumSeguridadSocial = emisorRow("NumSeguridadSocial")
                                If Receptore.Columns.Contains("Curp") Then .Receptor.Curp = emisorRow("Curp")
                                If Receptore.Columns.Contains("CuentaBancaria") Then .Receptor.CuentaBancaria = emisorRow("CuentaBancaria")
                            Next

                            ' The table takes the child element's name. Each SubContratacion row
                            ' becomes one entity, and the list is rebuilt for every Receptor
                            ' matched. Without such children, SubContrataciones is left as the new
                            ' ReceptorEntity has it.
                            If DsReceptor.Tables.Contains("SubContratacion") Then
                                .Receptor.SubContrataciones = New List(Of CFDLib.Entities.Complementos.Nomina12.SubContratacionEntity)
                                For Each emisorRow As System.Data.DataRow In DsReceptor.Tables("SubContratacion").Rows
                                    Dim SubContratacion As New CFDLib.Entities.Complementos.Nomina12.SubContratacionEntity
                                    If DsReceptor.Tables("SubContratacion").Columns.Contains("RfcLabora") Then SubContratacion.RfcLabora = emisorRow("RfcLabora")
                                    If DsReceptor.Tables("SubContratacion").Columns.Contains("PorcentajeTiempo") Then SubContratacion.PorcentajeTiempo = emisorRow("PorcentajeTiempo")
                                    .Receptor.SubContrataciones.Add(SubContratacion)
                                Next
                            End If
                        End If

                        ' Only RegistroPatronal is taken from the Emisor element; any other
                        ' attribute it carries is ignored.
                        If myXml.GetElementsByTagName("nomina12:Emisor").Count > 0 Then
                            .Emisor = New CFDLib.Entities.Complementos.Nomina12.EmisorEntity
                            Dim nodo As Xml.XmlNode = myXml.GetElementsByTagName("nomina12:Emisor").Item(0)
                            Dim XmlEmisor1 As New Xml.XmlTextReader(nodo.OuterXml, Xml.XmlNodeType.Element, Nothing)
                            Dim DsEmisor As New System.Data.DataSet

                            DsEmisor.ReadXml(XmlEmisor1)
                            ' An Emisor fragment from which ReadXml infers no table would make
                            ' Tables(0) throw; the count check leaves .Emisor as the empty entity
                            ' instead.
                            If DsEmisor IsNot Nothing AndAlso DsEmisor.Tables.Count > 0 Then
                                Dim Emisor As New System.Data.DataTable
                                Emisor = DsEmisor.Tables(0)
                                For Each emisorRow As System.Data.DataRow In Emisor.Rows
                                    If Emisor.Columns.Contains("RegistroPatronal") Then .Emisor.RegistroPatronal = emisorRow("RegistroPatronal")
                                Next

                            End If
                        End If

                        ' Here the receptor data sits as attributes on the Nomina element itself,
                        ' so the table is looked up by its local name "Nomina" rather than by
                        ' position. This branch replaces any Receptor set earlier in the loop.
                        If myXml.Name = "nomina:Nomina" Then
                            .Receptor = New CFDLib.Entities.Complementos.Nomina12.ReceptorEntity
                            Dim XmlReceptor1 As New Xml.XmlTextReader(myXml.OuterXml, Xml.XmlNodeType.Element, Nothing)
                            Dim DsReceptor As New System.Data.DataSet

                            DsReceptor.ReadXml(XmlReceptor1)

                            Dim Receptor As New System.Data.DataTable
                            Receptor = DsReceptor.Tables("Nomina")
                            For Each emisorRow As System.Data.DataRow In Receptor.Rows
                                If Receptor.Columns.Contains("ClaveEntFed") Then .Receptor.ClaveEntFed = emisorRow("ClaveEntFed")
                                If Receptor.Columns.Contains("SalarioDiarioIntegrado") Then .Receptor.SalarioDiarioIntegrado = emisorRow("SalarioDiarioIntegrado")
                                If Receptor.Columns.Contains("SalarioBaseCotApor") Then .Receptor.SalarioBaseCotApor = emisorRow("SalarioBaseCotApor")
                                If Receptor.Columns.Contains("Banco") Then .Receptor.Banco = emisorRow("Banco")
                                If Receptor.Columns.Contains("PeriodicidadPago") Then .Receptor.PeriodicidadPago = emisorRow("PeriodicidadPago")
                                If Receptor.Columns.Contains("RiesgoPuesto") Then .Receptor.RiesgoPuesto = emisorRow("RiesgoPuesto")
                                If Receptor.Columns.Contains("Puesto") Then .Receptor.Puesto = emisorRow("Puesto")
                                If Receptor.Columns.Contains("Departamento") Then .Receptor.Departamento = emisorRow("Departamento")
                                If Receptor.Columns.Contains("NumEmpleado") Then .Receptor.NumEmpleado = emisorRow("NumEmpleado")
                                If Receptor.Columns.Contains("TipoRegimen") Then .Receptor.TipoRegimen = emisorRow("TipoRegimen")
                                If Receptor.Columns.Contains("TipoJornada") Then .Receptor.TipoJornada = emisorRow("TipoJornada")
                                If Receptor.Columns.Contains("Sindicalizado") Then .Receptor.Sindicalizado = emisorRow("Sindicalizado")
                                If Receptor.Columns.Contains("TipoContrato") Then .Receptor.TipoContrato = emisorRow("TipoContrato")
                                If Receptor.Columns.Contains("Antiguedad") Then .Receptor.Antigüedad = emisorRow("Antiguedad")
                                If Receptor.Columns.Contains("FechaInicioRelLaboral") Then .Receptor.FechaInicioRelLaboral = emisorRow("FechaInicioRelLaboral")
                                If Receptor.Columns.Contains("NumSeguridadSocial") Then .Receptor.NumSeguridadSocial = emisorRow("NumSeguridadSocial")
                                If Receptor.Columns.Contains("Curp") Then .Receptor.Curp = emisorRow("Curp")
                                If Receptor.Columns.Contains("CuentaBancaria") Then .Receptor.CuentaBancaria = emisorRow("CuentaBancaria")
                                ' Emisor is replaced only when the Nomina element carries
                                ' RegistroPatronal; otherwise .Emisor keeps whatever an earlier
                                ' element set.
                                If Receptor.Columns.Contains("RegistroPatronal") Then
                                    .Emisor = New CFDLib.Entities.Complementos.Nomina12.EmisorEntity
                                    .Emisor.RegistroPatronal = emisorRow("RegistroPatronal")
                                End If
                            Next
                        End If
                    Next
                End If
            End With

            Return Nomina
        Catch ex As Exception
            ' Only the message and stack-trace text survive; the original exception type and
            ' InnerException are lost, so callers can only catch Exception.
            Throw New Exception(ex.Message & vbNewLine & ex.StackTrace)
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Reads the same file twice: once through CreateNominaObject and once as a 3.2 Comprobante.
    ''' gMaestraInfo.uuid must already be set because it feeds the payroll key. A Comprobante
    ''' without Conceptos throws at Conceptos(0).
    ''' </summary>
    Public Sub FillgMaestraObjectWithRecibo(ByRef gMaestraInfo As CLS_gMaestraInfo, ByVal FileName As String)
        Dim Nomina As CFDLib.Entities.NominaEntity = CreateNominaObject(FileName)
        Dim Comprobante As cfdv3_2.Comprobante = cfdv3_2.Comprobante.LoadFromFile(FileName)

        ' The first concept's description serves both as the payroll type and as an input to the
        ' payroll key.
        gMaestraInfo.TipoNomina = Comprobante.Conceptos(0).descripcion
        gMaestraInfo.ClaveNomina = CreateClavenomina(Comprobante.Receptor.rfc, Nomina.NumEmpleado, Nomina.FechaInicialPago, Nomina.FechaFinalPago, Comprobante.Conceptos(0).descripcion, gMaestraInfo.uuid)

        gMaestraInfo.PeriodicidadPago = Nomina.PeriodicidadPago
        gMaestraInfo.FechaPago = Nomina.FechaPago
    End Sub

    ''' <summary>
    ''' Same steps as the 3.2 file overload, run against the 3.3 Comprobante classes.
    ''' </summary>
    Public Sub FillgMaestraObjectWithRecibo3_3(ByRef gMaestraInfo As CLS_gMaestraInfo, ByVal FileName As String)
        Dim Nomina As CFDLib.Entities.NominaEntity = CreateNominaObject(FileName)
        Dim Comprobante As cfdv3_3.Comprobante = cfdv3_3.Comprobante.LoadFromFile(FileName)

        gMaestraInfo.TipoNomina = Comprobante.Conceptos(0).Descripcion
        gMaestraInfo.ClaveNomina = CreateClavenomina(Comprobante.Receptor.Rfc, Nomina.NumEmpleado, Nomina.FechaInicialPago, Nomina.FechaFinalPago, Comprobante.Conceptos(0).Descripcion, gMaestraInfo.uuid)

        gMaestraInfo.PeriodicidadPago = Nomina.PeriodicidadPago
        gMaestraInfo.FechaPago = Nomina.FechaPago
    End Sub

    ''' <summary>
    ''' Works from an already loaded Comprobante and its DataSet, so no file is read. The UUID comes
    ''' from the parameter, not from gMaestraInfo.uuid.
    ''' </summary>
    Public Sub FillgMaestraObjectWithRecibo(ByRef gMaestraInfo As CLS_gMaestraInfo, ByVal Comprobante As cfdv3_2.Comprobante, ByVal DsComprobante As System.Data.DataSet, ByVal UUID As String)
        Dim Nomina As CFDLib.Entities.NominaEntity = CreateNominaObject(DsComprobante)

        gMaestraInfo.TipoNomina = Comprobante.Conceptos(0).descripcion
        gMaestraInfo.ClaveNomina = CreateClavenomina(Comprobante.Receptor.rfc, Nomina.NumEmpleado, Nomina.FechaInicialPago, Nomina.FechaFinalPago, Comprobante.Conceptos(0).descripcion, UUID)

        gMaestraInfo.PeriodicidadPago = Nomina.PeriodicidadPago
        gMaestraInfo.FechaPago = Nomina.FechaPago
    End Sub

    ''' <summary>
    ''' Unlike the older-format overloads, this one also sets the amounts. For example,
    ''' TotalPercepciones 10000, TotalOtrosPagos 500 and TotalDeducciones 1500 give Total 9000,
    ''' Subtotal 10500 and Descuento 1500. Nomina.Receptor must be non-Nothing, or the key and
    ''' PeriodicidadPago lines throw.
    ''' </summary>
    Public Sub FillgMaestraObjectWithRecibo12(ByRef gMaestraInfo As CLS_gMaestraInfo, ByVal FileName As String)
        Dim Comprobante As cfdv3_2.Comprobante = cfdv3_2.Comprobante.LoadFromFile(FileName)
        Dim Nomina As CFDLib.Entities.Complementos.Nomina12.NominaEntity = CreateNomina12Object(FileName, Comprobante)

        gMaestraInfo.TipoNomina = Comprobante.Conceptos(0).descripcion
        gMaestraInfo.ClaveNomina = CreateClavenomina12(Comprobante.Receptor.rfc, Nomina.Receptor.NumEmpleado, Nomina.FechaInicialPago, Nomina.FechaFinalPago, Comprobante.Conceptos(0).descripcion, gMaestraInfo.uuid)

        gMaestraInfo.PeriodicidadPago = Nomina.Receptor.PeriodicidadPago
        gMaestraInfo.FechaPago = Nomina.FechaPago
        gMaestraInfo.Total = Nomina.TotalPercepciones + Nomina.TotalOtrosPagos - Nomina.TotalDeducciones
        gMaestraInfo.Subtotal = Nomina.TotalPercepciones + Nomina.TotalOtrosPagos
        gMaestraInfo.Descuento = Nomina.TotalDeducciones
    End Sub

    Public Sub FillgMaestraObjectWithRecibo12_3_3(ByRef gMaestraInfo As CLS_gMaestraInfo, ByVal FileName As String)
        Dim Comprobante = cfdv3_3.Comprobante.LoadFromFile(FileName) 'Usar version 3_3
        Dim Nomina As CFDLib.Entities.Complementos.Nomina12.NominaEntity = CreateNomina12Object3_3(FileName, Comprobante) 'Usar version 3_3

        gMaestraInfo.TipoNomina = Comprobante.Conceptos(0).Descripcion
        gMaestraInfo.ClaveNomina = CreateClavenomina12(Comprobante.Receptor.RFC, Nomina.Receptor.NumEmpleado, Nomina.FechaInicialPago, Nomina.FechaFinalPago, Comprobante.Conceptos(0).Descripcion, gMaestraInfo.uuid)

        gMaestraInfo.PeriodicidadPago = Nomina.Receptor.PeriodicidadPago
        gMaestraInfo.FechaPago = Nomina.FechaPago
        ' Same arithmetic as the 3.2 version: deductions are subtracted for Total and reported
        ' separately as Descuento.
        gMaestraInfo.Total = Nomina.TotalPercepciones + Nomina.TotalOtrosPagos - Nomina.TotalDeducciones
        gMaestraInfo.Subtotal = Nomina.TotalPercepciones + Nomina.TotalOtrosPagos
        gMaestraInfo.Descuento = Nomina.TotalDeducciones
    End Sub

    ''' <summary>
    ''' Fills from an entity that is already built, without a Comprobante. ClaveNomina is set to an
    ''' empty string, and Total, Subtotal and Descuento are left as they were.
    ''' </summary>
    Public Sub FillgMaestraObjectWithRecibo12_3_3_List(ByRef gMaestraInfo As CLS_gMaestraInfo, ByVal Nomina As CFDLib.Entities.Complementos.Nomina12.NominaEntity)

        gMaestraInfo.TipoNomina = Nomina.TipoNomina
        gMaestraInfo.ClaveNomina = ""
        gMaestraInfo.PeriodicidadPago = Nomina.Receptor.PeriodicidadPago
        gMaestraInfo.FechaPago = Nomina.FechaPago
    End Sub

    ''' <summary>
    ''' DataSet-based Nomina 1.2 overload for 3.2. It sets the key, periodicity and pay date but not
    ''' the amount fields that the file-based overload fills.
    ''' </summary>
    Public Sub FillgMaestraObjectWithRecibo12(ByRef gMaestraInfo As CLS_gMaestraInfo, ByVal Comprobante As cfdv3_2.Comprobante, ByVal DsComprobante As System.Data.DataSet)
        Dim Nomina As CFDLib.Entities.Complementos.Nomina12.NominaEntity = CreateNomina12Object(DsComprobante, Comprobante)

        gMaestraInfo.TipoNomina = Comprobante.Conceptos(0).descripcion
        gMaestraInfo.ClaveNomina = CreateClavenomina12(Comprobante.Receptor.rfc, Nomina.Receptor.NumEmpleado, Nomina.FechaInicialPago, Nomina.FechaFinalPago, Comprobante.Conceptos(0).descripcion, gMaestraInfo.uuid)

        gMaestraInfo.PeriodicidadPago = Nomina.Receptor.PeriodicidadPago
        gMaestraInfo.FechaPago = Nomina.FechaPago
    End Sub

#End Region

#Region "<Funciones>"

    ''' <summary>
    ''' Looks up the "GetRecibos" report and starts a new definition when none is found. On every
    ''' call it rewrites the name, description, type and SQL, then saves only when ActualizarPorChk
    ''' is set. It returns the report's Id, or the saved Id, or 0.
    ''' </summary>
    Public Overridable Function GetOrCreateDefaultFormatPrint() As Integer
        Dim IdReport As Integer = 0
        Dim SQLStatement As String = "EXEC [DBO].[RPT_USP_GetReciboZalrevik] @gMaestraIds"
        Dim ReportBAL As New CLS_ReportBAL
        Dim ReportInfo As CLS_ReportInfo = ReportBAL.GetReport("GetRecibos")

        ' Any Id of zero or less counts as not found, so a new, unsaved info object is used
        ' instead.
        If ReportInfo Is Nothing OrElse Not ReportInfo.Id > 0 Then ReportInfo = New CLS_ReportInfo

        With ReportInfo
            .Name = "GetRecibos"
            .Description = "Formato de impresion de recibos de nómina"
            .ReportType = CLS_ReportInfo.eReportType.CrystalReport
            .SQLStatement = SQLStatement

            ' The single question declares the @gMaestraIds parameter used by the stored-procedure
            ' call, as free text compared with "=".
            Dim Questions As New List(Of CLS_ReportQuestionInfo)
            Dim Question As New CLS_ReportQuestionInfo
            With Question
                .FilterName = "@gMaestraIds"
                .FilterPrompt = "Maestras Id"
                .FieldType = "TEXTO"
                .CompareOperator = "="
            End With
            Questions.Add(Question)

            If .ActualizarPorChk Then IdReport = ReportBAL.Save(ReportInfo, Questions)
            ' An existing report with Id 7 returns 7 whether or not it was saved. A new report
            ' returns the id from Save, or 0 if ActualizarPorChk was false.
            IdReport = If(.Id > 0, .Id, IdReport)
        End With

        ' The attachment is keyed by program "dbCONF_REPORTES" plus the report id. The .rpt file
        ' name and AttachDate are rewritten on every call that has ActualizarPorChk set.
        If ReportInfo.ActualizarPorChk Then
            Dim FileAttachBAL As New CLS_FileAttach
            Dim FileAttachInfo As CLS_FileAttachInfo = FileAttachBAL.GetFileAttach("dbCONF_REPORTES", IdReport, True)
            ' An attachment counts as missing when it is Nothing or its Id is not positive; a new
            ' one is then bound to this report id before saving.
            If FileAttachInfo Is Nothing OrElse Not FileAttachInfo.Id > 0 Then FileAttachInfo = New CLS_FileAttachInfo With {.ProgramSec = "dbCONF_REPORTES", .IdSec = IdReport}
            FileAttachInfo.AttachDate = Now
            FileAttachInfo.FileName = "ReciboZalrevikRPT_V12_08.rpt"
            ' The file data, read with the attachment above, is kept.
            FileAttachBAL.Save(FileAttachInfo)
        End If

        Return IdReport
    End Function

    Public Overridable Function FindBy(ByVal ReciboInfo As CLS_ReciboInfo) As List(Of CLS_ReciboInfo)
        ' Passes the filter object straight to m_ReciboDAL and returns its list as is.
        Return m_ReciboDAL.FindBy(ReciboInfo)
    End Function

    Public Overridable Function CreateIdComprobanteIndex() As Boolean
        ' The Boolean result comes straight from m_ReciboDAL.
        Return m_ReciboDAL.CreateIdComprobanteIndex()
    End Function

    Public Overridable Function CreateClaveNominaIndex() As Boolean
        ' Same plain hand-off to m_ReciboDAL as CreateIdComprobanteIndex.
        Return m_ReciboDAL.CreateClaveNominaIndex()
    End Function

#End Region


End Class
End Namespace
