' Builds QR code images for invoices and withholding documents, stores them as one record per
' invoice, and describes the book that holds those records. Each BuildQRCode overload formats a
' query string from the issuer and receiver tax IDs, the rounded total and the UUID, then encodes
' it as a bitmap. The BuildAndInsertQRCode overloads call a BuildQRCode overload and then Save,
' which inserts or updates through CLS_QRCodeDAO. The ConnectionString set on this instance is
' passed to every data object it creates, so it must be set before any method that reads data.
' Errors are caught, written to the console and rethrown with the method name prefixed.
Imports System.Drawing

Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace BusinessLayer
    ''' <summary>
    ''' Business layer for QR code records. It owns one CLS_QRCodeDAO for saves and deletes, and
    ''' creates short-lived data objects for reads and lookups.
    ''' </summary>
    Public Class CLS_QRCodeBAL
        ''' <summary>
        ''' Used as the book's Name in GetBookStructure, and through it as the template Description.
        ''' </summary>
        Public Const BookName As String = "eFact_QRCode"

        ''' <summary>
        ''' Shared DAO created in the constructor. It holds the connection string behind the
        ''' ConnectionString property and serves Save, both DeleteQRCode overloads and the existence
        ''' check.
        ''' </summary>
        Private m_QRCodeDAL As CLS_QRCodeDAO

        Public Const SPComprobanteQRCode As String = "usp_RPT_GetComprobanteQRCode"
        ''' <summary>
        ''' Copied into the template's Version by GetBookStructure.
        ''' </summary>
        Public Const TemplateVersion As String = "3.6.6.8"
        ''' <summary>
        ''' Reads and writes the connection string on m_QRCodeDAL; this class stores no copy of its
        ''' own. Other methods read it back here to configure the DAOs and BALs they create, so
        ''' changing it affects every later call.
        ''' </summary>
        Property ConnectionString() As String
            Get
                Return m_QRCodeDAL.ConnectionString
            End Get
            Set(ByVal value As String)
                m_QRCodeDAL.ConnectionString = value
            End Set
        End Property
        ''' <summary>
        ''' Creating the DAO here lets the ConnectionString property delegate to it from the first
        ''' use.
        ''' </summary>
        Sub New()
            m_QRCodeDAL = New CLS_QRCodeDAO
        End Sub
        ''' <summary>
        ''' Passes the whole invoice entity to the DAO, which decides how to identify the row to
        ''' delete; the returned integer comes straight from the DAO.
        ''' </summary>
        Function DeleteQRCode(ComprobanteInfo As CLS_ComprobanteInfo) As Integer
            Return m_QRCodeDAL.DeleteQRCode(ComprobanteInfo)
        End Function
        ''' <summary>
        ''' Deletes by book id and record id and returns the DAO's integer result unchanged.
        ''' </summary>
        Function DeleteQRCode(BookId As Integer, Id As Integer) As Integer
            Return m_QRCodeDAL.DeleteQRCode(BookId, Id)
        End Function

        ''' <summary>
        ''' Upsert keyed on the triple (ComprobanteId, ComprobanteBookId, Direction): if no row
        ''' exists it inserts, otherwise it updates. It returns whatever integer Insert or Update
        ''' returns.
        ''' </summary>
        Function Save(ByVal QRCodeInfo As CLS_QRCodeInfo) As Integer
            Try
                If QRCodeInfo IsNot Nothing Then
                    ' The existence check and the write are two separate DAO calls, so the choice
                    ' between Insert and Update is made before the write happens.
                    If Not m_QRCodeDAL.QRCodeExists(QRCodeInfo.ComprobanteId, QRCodeInfo.ComprobanteBookId, QRCodeInfo.Direction) Then
                        Return m_QRCodeDAL.Insert(QRCodeInfo)
                    Else
                        Return m_QRCodeDAL.Update(QRCodeInfo)
                    End If
                Else
                    ' A Nothing argument is thrown here and then caught just below, so the caller
                    ' sees "CLS_QRCodeBAL.Save: " followed by this message.
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                End If
            Catch ex As Exception
                ' Only the message is kept. The new Exception drops the original type and stack,
                ' so callers can rely only on the text.
                Dim msg As String = String.Format("CLS_QRCodeBAL.Save: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Creates a fresh DAO with the current connection string for each read instead of using
        ''' m_QRCodeDAL.
        ''' </summary>
        Function GetEntityObject(ByVal Id As Integer) As CLS_QRCodeInfo
            Dim _QRCodeDAL As New CLS_QRCodeDAO() With {.ConnectionString = ConnectionString}
            Return _QRCodeDAL.GetEntityObject(Id)
        End Function

        ''' <summary>
        ''' Looks up the QR record by the same three-part key that Save uses for its existence
        ''' check.
        ''' </summary>
        Function GetEntityObject(ByVal ComprobanteId As Integer, ByVal ComprobanteBookId As Integer, ByVal Direction As CLS_ComprobanteInfo.eCFDDirection) As CLS_QRCodeInfo
            Dim _QRCodeDAL As New CLS_QRCodeDAO() With {.ConnectionString = ConnectionString}
            Return _QRCodeDAL.GetEntityObject(ComprobanteId, ComprobanteBookId, Direction)
        End Function

        ''' <summary>
        ''' Builds the book definition for QR code records: a CLS_BookInfo plus a template with
        ''' three numeric, mandatory entry fields (ComprobanteId, ComprobanteBookId, Direction).
        ''' These match the key that Save uses. AssemblyName is passed through unchanged to the
        ''' CLS_BookStructure.
        ''' </summary>
        Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Try
                Dim Description As String = "Book que almacena los QR Code de los cfds generados con version 3 de CFD."

                Dim BOOK As New CLS_BookInfo

                With BOOK
                    .ActualFolio = 1
                    .InitialFolio = 1
                    ' Reads the login of the global current user. If that global is not set, the
                    ' resulting exception is wrapped with the label
                    ' "GetConfiguracionBookStructure".
                    .LastUser = LORVAVEX.EVRERA.[GLOBAL].gUsuario.Login
                    .Name = BookName
                    .Description = "QR Code de Comprobantes"
                    .Status = 0
                End With

                Dim Fields As New CLS_Template_Field_Collection
                Dim Field As New CLS_Template_Fields

                ' Fields are laid out in one column, 20 units apart (Y = 0, 20, 40), with lettered
                ' positions A, B, C and tab order 0, 5, 10.
                With Field
                    .Coord_X = 0
                    .Coord_Y = 0
                    .Description = "Comprobante Id:"
                    .FieldName = "ComprobanteId"
                    .FieldType = "NUMERO"
                    .isMandatory = True
                    .Length = 50
                    .Letter = "A"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 0
                    ' Only ComprobanteId gets a default value (1); the other two fields have none.
                    .DefaultValue = 1
                End With

                Fields.Add(Field)

                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 20
                    .Description = "Comprobante Book Id:"
                    .FieldName = "ComprobanteBookId"
                    .FieldType = "NUMERO"
                    .isMandatory = True
                    .Length = 50
                    .Letter = "B"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 5
                End With

                Fields.Add(Field)


                Field = New CLS_Template_Fields
                With Field
                    .Coord_X = 0
                    .Coord_Y = 40
                    .Description = "Dirección CFD"
                    .FieldName = "Direction"
                    .FieldType = "NUMERO"
                    .isMandatory = True
                    .Length = 50
                    .Letter = "C"
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 10
                End With

                Fields.Add(Field)

                ' The template's Description is the book's Name, so both equal BookName.
                Dim Template As New CLS_Template
                With Template
                    .Description = BOOK.Name
                    .Fields = Fields
                    .Version = TemplateVersion
                End With

                Return New CLS_BookStructure(AssemblyName, BOOK, "Book de QRCodes de los comprobantes.", Template)
            Catch ex As Exception
                ' The label in this message differs from the method name, so log searches must use
                ' this text.
                Dim msg As String = String.Format("CLS_QRCodeBAL.GetConfiguracionBookStructure: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Shared, so the DAO it creates is not given any instance's ConnectionString.
        ''' </summary>
        Shared Sub AlterTableFieldQRCode()
            Dim DAL As New CLS_QRCodeDAO
            DAL.AlterTableFieldQRCode()
        End Sub

        ''' <summary>
        ''' Realiza la construcción del QR del comprobante
        ''' </summary>
        Function BuildQRCode(ComprobanteInfo As CLS_ComprobanteInfo) As Byte()
            ' Builds the QR image for a stored invoice. It reads the issuer's RFC from the company
            ' record and the CFD version and decimal count from the general configuration, then
            ' encodes the text as BMP bytes.
            Dim Text As String
            Dim RFCEmisor As String
            Try
                Dim urlfacturaElectronica As String = "https://verificacfdi.facturaelectronica.sat.gob.mx/default.aspx"
                Dim Total As Double
                Dim _ComprobanteBAL As New CLS_ComprobanteBAL()
                Dim _CompaniaDAO As New LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.DefaultBooks.CLS_CompaniaDAO
                _CompaniaDAO.ConnectionString = Me.ConnectionString
                Dim CompaniaInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = _CompaniaDAO.GetCompaniaInfo()

                ' The issuer RFC always comes from the company record, never from ComprobanteInfo.
                RFCEmisor = CompaniaInfo.Rfc
                'Creando el QR
                Dim BAL As New CLS_GeneralConfigBAL
                BAL.ConnectionString = Me.ConnectionString
                Dim INFO As LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo = BAL.LoadGeneralConfiguracion()
                ' Default precision used when there is no configuration or NoDecimalesCFD is
                ' outside 0 to 9.
                Dim IntGralDecimales As Integer = 2
                ' Converts the total using the exchange rate, treating a rate of 0 as 1. For
                ' example, Total 1160 with Paridad 20 gives 58, and with Paridad 0 it stays 1160.
                Total = ComprobanteInfo.Total / IIf(ComprobanteInfo.Paridad = 0, 1, ComprobanteInfo.Paridad)

                If INFO IsNot Nothing Then
                    ' Only values 0 through 9 are accepted. A value of 12, for example, is ignored
                    ' and 2 is kept, which keeps Math.Round's digit count in its allowed range.
                    If INFO.NoDecimalesCFD >= 0 AndAlso INFO.NoDecimalesCFD < 10 Then IntGralDecimales = INFO.NoDecimalesCFD
                End If

                ' CFDI33 and CFDI40 produce the full verification URL. Any other version, or a
                ' missing configuration, falls through to the short query-string form below.
                If INFO IsNot Nothing AndAlso (INFO.CFDVersion = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI33 OrElse INFO.CFDVersion = LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40) Then
                    ' The tt value is rounded to the configured decimals and then always printed
                    ' with six decimal places. For example, 1234.5678 at 2 decimals gives
                    ' "1234.570000". The fe value is the last 8 characters of DigitalSeal, so a
                    ' seal shorter than 8 characters or a Nothing seal throws.
                    Text = String.Format("{0}?id={1}&re={2}&rr={3}&tt={4}&fe={5}",
                                 urlfacturaElectronica,
                                 ComprobanteInfo.UUID,
                                 RFCEmisor,
                                 ComprobanteInfo.ReceptorRfc,
                                 Format(Math.Round(Total, IntGralDecimales), "#########0.000000"),
                                 ComprobanteInfo.DigitalSeal.Substring(ComprobanteInfo.DigitalSeal.Length - 8))
                Else
                    ' The short form has no host part and orders its parameters re, rr, tt, id,
                    ' which differs from the id-first order of the URL form.
                    Text = String.Format("?re={0}&rr={1}&tt={2}&id={3}",
                                          RFCEmisor,
                                          ComprobanteInfo.ReceptorRfc,
                                          Format(Math.Round(Total, IntGralDecimales), "#########0.000000"),
                                          ComprobanteInfo.UUID)
                End If

                ' Byte mode with UTF-8 encodes the text as-is. Error correction Q and scale 7
                ' (pixels per module) match the other overloads, and version 0 lets the encoder
                ' choose the symbol size from the text length.
                Dim qrCodeEncoder As New ThoughtWorks.QRCode.Codec.QRCodeEncoder
                With qrCodeEncoder
                    .QRCodeEncodeMode = ThoughtWorks.QRCode.Codec.QRCodeEncoder.ENCODE_MODE.BYTE
                    .QRCodeErrorCorrect = ThoughtWorks.QRCode.Codec.QRCodeEncoder.ERROR_CORRECTION.Q
                    .QRCodeVersion = 0
                    .QRCodeScale = 7
                End With

                Dim qrCodeImage As Image = qrCodeEncoder.Encode(Text, System.Text.Encoding.UTF8)
                ' Returns the image as BMP bytes. The BuildAndInsertQRCode callers check this
                ' result for Nothing before saving.
                Return LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(qrCodeImage, System.Drawing.Imaging.ImageFormat.Bmp)
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_QRCodeBAL.BuildQRCode: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function
        ''' <summary>
        ''' QR for a withholding document. The total is MontoTotOperacion with no exchange-rate
        ''' division, and the output is always the short query-string form with no URL host and no
        ''' fe value.
        ''' </summary>
        Function BuildQRCode(ComprobanteInfo As CFDLib.Entities.Retenciones.RetencionesEntity) As Byte()
            Dim _CompaniaDAO As New LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.DefaultBooks.CLS_CompaniaDAO
            Dim RFCEmisor As String
            Dim Total As Double
            Try
                _CompaniaDAO.ConnectionString = Me.ConnectionString
                Dim CompaniaInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = _CompaniaDAO.GetCompaniaInfo()
                RFCEmisor = CompaniaInfo.Rfc
                'Creando el QR
                Dim BAL As New CLS_GeneralConfigBAL
                BAL.ConnectionString = Me.ConnectionString
                Dim INFO As LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo = BAL.LoadGeneralConfiguracion()
                Dim IntGralDecimales As Integer = 2
                ' No Paridad step here, unlike the invoice overloads; the amount is used as
                ' stored.
                Total = ComprobanteInfo.Totales.MontoTotOperacion

                If INFO IsNot Nothing Then
                    ' Same 0 to 9 limit on decimals as the invoice overload, with 2 as the
                    ' fallback.
                    If INFO.NoDecimalesCFD >= 0 AndAlso INFO.NoDecimalesCFD < 10 Then IntGralDecimales = INFO.NoDecimalesCFD
                End If
                Dim QRRec As String = ""
                ' ToUpper makes the comparison case-insensitive. If Nacionalidad is Nothing, this
                ' throws and the error is wrapped below.
                Dim Nacionalidad As String = ComprobanteInfo.Receptor.Nacionalidad.ToUpper()
                ' Domestic receivers put their RFC in rr. When RFCRecep is empty or Nothing, the
                ' fixed literal shown is used in its place.
                If (Nacionalidad.Equals("NACIONAL")) Then
                    QRRec = String.Format("?re={0}&rr={1}&tt={2}&id={3}",
                                          RFCEmisor,
                                          IIf(Not String.IsNullOrEmpty(ComprobanteInfo.Receptor.Nacional.RFCRecep), ComprobanteInfo.Receptor.Nacional.RFCRecep, "XAXX010101000"),
                                          Format(Math.Round(Total, IntGralDecimales), "#########0.000000"),
                                          ComprobanteInfo.Retenciones.UUID)
                Else
                    ' Any value other than "NACIONAL" is treated as foreign. The foreign tax
                    ' registration number goes in nr instead of rr.
                    QRRec = String.Format("?re={0}&nr={1}&tt={2}&id={3}",
                                          RFCEmisor,
                                          ComprobanteInfo.Receptor.Extranjero.NumRegIdTrib,
                                          Format(Math.Round(Total, IntGralDecimales), "#########0.000000"),
                                          ComprobanteInfo.Retenciones.UUID)
                End If


                Dim qrCodeEncoder As New ThoughtWorks.QRCode.Codec.QRCodeEncoder
                With qrCodeEncoder
                    .QRCodeEncodeMode = ThoughtWorks.QRCode.Codec.QRCodeEncoder.ENCODE_MODE.BYTE
                    .QRCodeErrorCorrect = ThoughtWorks.QRCode.Codec.QRCodeEncoder.ERROR_CORRECTION.Q
                    .QRCodeVersion = 0
                    .QRCodeScale = 7
                End With

                Dim qrCodeImage As Image = qrCodeEncoder.Encode(QRRec, System.Text.Encoding.UTF8)
                Return LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(qrCodeImage, System.Drawing.Imaging.ImageFormat.Bmp)
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_QRCodeBAL.BuildQRCode: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Builds a QR from loose values. RFC is the receiver, and the issuer RFC is read from the
        ''' company record. NoDecimalesCFD is used without a range check, so a value that Math.Round
        ''' rejects throws and is wrapped.
        ''' </summary>
        Function BuildQRCode(ByVal Total As Double,
                             ByVal Paridad As Double,
                             ByVal VersionSAT As String,
                             ByVal DigitalSeal As String,
                             ByVal RFC As String,
                             ByVal UUID As String,
                             ByVal NoDecimalesCFD As Integer) As Byte()
            Dim Text As String
            Dim Cada_8, RFCEmisor As String
            Try
                Dim urlfacturaElectronica As String = "https://verificacfdi.facturaelectronica.sat.gob.mx/default.aspx"
                Dim Decimales As Integer
                Dim _ComprobanteBAL As New CLS_ComprobanteBAL()
                Dim _CompaniaDAO As New LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.DefaultBooks.CLS_CompaniaDAO
                _CompaniaDAO.ConnectionString = Me.ConnectionString
                Dim CompaniaInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = _CompaniaDAO.GetCompaniaInfo()

                Decimales = NoDecimalesCFD
                RFCEmisor = CompaniaInfo.Rfc
                ' Same exchange-rate rule as the invoice overload: a Paridad of 0 leaves the total
                ' unchanged.
                Dim Tot As Double = Total / IIf(Paridad = 0, 1, Paridad)

                ' Only the exact string "3.3" gets the URL form with fe. Every other value,
                ' including "4.0", an empty string or Nothing, gets the short form.
                If (VersionSAT = "3.3") Then
                    ' Takes the last 8 characters of the seal. A seal shorter than 8 characters
                    ' makes Substring throw.
                    Cada_8 = DigitalSeal.Substring(DigitalSeal.Length - 8)
                    Text = String.Format("{0}?id={1}&re={2}&rr={3}&tt={4}&fe={5}",
                                         urlfacturaElectronica,
                                         UUID,
                                         RFCEmisor,
                                         RFC,
                                         Format(Math.Round(Tot, Decimales), "#########0.000000"),
                                         Cada_8)
                Else
                    Text = String.Format("?re={0}&rr={1}&tt={2}&id={3}",
                                         RFCEmisor,
                                         RFC,
                                         Format(Math.Round(Tot, Decimales), "#########0.000000"),
                                         UUID)
                End If

                Dim qrCodeEncoder As New ThoughtWorks.QRCode.Codec.QRCodeEncoder
                With qrCodeEncoder
                    .QRCodeEncodeMode = ThoughtWorks.QRCode.Codec.QRCodeEncoder.ENCODE_MODE.BYTE
                    .QRCodeErrorCorrect = ThoughtWorks.QRCode.Codec.QRCodeEncoder.ERROR_CORRECTION.Q
                    .QRCodeVersion = 0
                    .QRCodeScale = 7
                End With

                Dim qrCodeImage As Image = qrCodeEncoder.Encode(Text, System.Text.Encoding.UTF8)
                Return LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(qrCodeImage, System.Drawing.Imaging.ImageFormat.Bmp)
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_QRCodeBAL.BuildQRCode: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Same as the previous overload except that both RFCs come from the arguments, so the
        ''' issuer is not taken from the company record.
        ''' </summary>
        Function BuildQRCode(ByVal Total As Double,
                                    ByVal Paridad As Double,
                                    ByVal VersionSAT As String,
                                    ByVal DigitalSeal As String,
                                    ByVal RFCEmisor As String,
                                    ByVal RFCReceptor As String,
                                    ByVal UUID As String,
                                    ByVal NoDecimalesCFD As Integer) As Byte()
            Dim Text As String
            Dim Cada_8 As String
            Try
                Dim urlfacturaElectronica As String = "https://verificacfdi.facturaelectronica.sat.gob.mx/default.aspx"
                Dim Decimales As Integer
                Dim _ComprobanteBAL As New CLS_ComprobanteBAL()
                Dim _CompaniaDAO As New LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.DefaultBooks.CLS_CompaniaDAO
                _CompaniaDAO.ConnectionString = Me.ConnectionString
                Dim CompaniaInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = _CompaniaDAO.GetCompaniaInfo()

                Decimales = NoDecimalesCFD
                Dim Tot As Double = Total / IIf(Paridad = 0, 1, Paridad)

                ' As above, only "3.3" selects the full URL form.
                If (VersionSAT = "3.3") Then
                    Cada_8 = DigitalSeal.Substring(DigitalSeal.Length - 8)
                    Text = String.Format("{0}?id={1}&re={2}&rr={3}&tt={4}&fe={5}",
                                         urlfacturaElectronica,
                                         UUID,
                                         RFCEmisor,
                                         RFCReceptor,
                                         Format(Math.Round(Tot, Decimales), "#########0.000000"),
                                         Cada_8)
                Else
                    Text = String.Format("?re={0}&rr={1}&tt={2}&id={3}",
                                          RFCEmisor,
                                          RFCReceptor,
                                          Format(Math.Round(Tot, Decimales), "#########0.000000"),
                                          UUID)
                End If

                Dim qrCodeEncoder As New ThoughtWorks.QRCode.Codec.QRCodeEncoder
                With qrCodeEncoder
                    .QRCodeEncodeMode = ThoughtWorks.QRCode.Codec.QRCodeEncoder.ENCODE_MODE.BYTE
                    .QRCodeErrorCorrect = ThoughtWorks.QRCode.Codec.QRCodeEncoder.ERROR_CORRECTION.Q
                    .QRCodeVersion = 0
                    .QRCodeScale = 7
                End With

                Dim qrCodeImage As Image = qrCodeEncoder.Encode(Text, System.Text.Encoding.UTF8)
                Return LORVAVEX.EVRERA.BusinessLayer.CLS_Image.ConvertImageToByteArray(qrCodeImage, System.Drawing.Imaging.ImageFormat.Bmp)
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_QRCodeBAL.BuildQRCode: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Builds the QR for an invoice entity and saves it. The record is always stored with
        ''' Direction FacturasEmitidas, so that is the key Save uses for its insert-or-update check.
        ''' </summary>
        Function BuildAndInsertQRCode(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Boolean
            Try
                If ComprobanteInfo IsNot Nothing Then
                    Dim INFO As New CLS_QRCodeInfo
                    With INFO
                        .ComprobanteBookId = ComprobanteInfo.ComprobanteBookId
                        .ComprobanteId = ComprobanteInfo.Id
                        .Direction = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas
                        .QRCode = BuildQRCode(ComprobanteInfo)
                        ' Guards against a Nothing byte array. An exception from BuildQRCode
                        ' itself reaches the catch below already wrapped, producing a message such
                        ' as "CLS_QRCodeBAL.BuildAndSaveQRCode: CLS_QRCodeBAL.BuildQRCode: ...".
                        If .QRCode Is Nothing Then Throw New Exception("No pude generar el QRCode de esta factura.")
                    End With

                    ' The integer returned by Save is discarded; success is reported only by
                    ' returning True.
                    Save(INFO)

                    Return True
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                End If
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_QRCodeBAL.BuildAndSaveQRCode: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Withholding version. The record's book id and id come from the Retenciones node, and
        ''' Direction is still set to FacturasEmitidas.
        ''' </summary>
        Function BuildAndInsertQRCode(ComprobanteInfo As CFDLib.Entities.Retenciones.RetencionesEntity) As Boolean
            Try
                If Not ComprobanteInfo Is Nothing Then
                    Dim INFO As New CLS_QRCodeInfo
                    With INFO
                        .ComprobanteBookId = ComprobanteInfo.Retenciones.BookId
                        .ComprobanteId = ComprobanteInfo.Retenciones.Id
                        .Direction = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas
                        .QRCode = BuildQRCode(ComprobanteInfo)
                        If .QRCode Is Nothing Then Throw New Exception("No pude generar el QRCode de esta factura.")
                    End With

                    Save(INFO)

                    Return True
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                End If
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_QRCodeBAL.BuildAndSaveQRCode: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Both ids must be greater than 0, otherwise it throws. It loads the invoice and then
        ''' follows the same path as the entity overload.
        ''' </summary>
        Function BuildAndInsertQRCode(ByVal ComprobanteBookId As Integer,
                                      ByVal ComprobanteId As Integer) As Boolean
            Try
                If ComprobanteBookId > 0 AndAlso ComprobanteId > 0 Then
                    ' This CLS_ComprobanteBAL is not given this instance's ConnectionString before
                    ' GetComprobante is called.
                    Dim ComprobanteBAL As New CLS_ComprobanteBAL
                    Dim ComprobanteInfo As New CLS_ComprobanteInfo
                    ComprobanteInfo.Id = ComprobanteId
                    ComprobanteInfo.ComprobanteBookId = ComprobanteBookId
                    ' The loaded entity replaces the stub. If nothing is returned, BuildQRCode
                    ' fails when it reads Total, and the error is wrapped.
                    ComprobanteInfo = ComprobanteBAL.GetComprobante(ComprobanteInfo)

                    Dim QRCodeInfo As New CLS_QRCodeInfo
                    With QRCodeInfo
                        ' The key comes from the arguments, not from the loaded entity.
                        .ComprobanteBookId = ComprobanteBookId
                        .ComprobanteId = ComprobanteId
                        .Direction = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas
                        .QRCode = BuildQRCode(ComprobanteInfo)
                        If .QRCode Is Nothing Then Throw New Exception("No pude generar el QRCode de esta factura.")
                    End With

                    Save(QRCodeInfo)

                    Return True
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                End If
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_QRCodeBAL.BuildAndSaveQRCode: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Both ids must be greater than 0. It delegates to the seven-argument BuildQRCode, so the
        ''' issuer RFC comes from the company record and RFC is the receiver.
        ''' </summary>
        Function BuildAndInsertQRCode(ByVal BookId As Integer,
                                      ByVal Id As Integer,
                                      ByVal Total As Double,
                                      ByVal Paridad As Double,
                                      ByVal VersionSAT As String,
                                      ByVal DigitalSeal As String,
                                      ByVal RFC As String,
                                      ByVal UUID As String,
                                      ByVal NoDecimalesCFD As Integer) As Boolean
            Try
                If BookId > 0 AndAlso Id > 0 Then
                    Dim QRCodeInfo As New CLS_QRCodeInfo
                    With QRCodeInfo
                        .ComprobanteBookId = BookId
                        .ComprobanteId = Id
                        .Direction = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas
                        .QRCode = BuildQRCode(Total, Paridad, VersionSAT, DigitalSeal, RFC, UUID, NoDecimalesCFD)
                        If .QRCode Is Nothing Then Throw New Exception("No pude generar el QRCode de esta factura.")
                    End With

                    Save(QRCodeInfo)

                    Return True
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                End If
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_QRCodeBAL.BuildAndSaveQRCode: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Same as the previous overload, except that both RFCs are passed through to the
        ''' eight-argument BuildQRCode.
        ''' </summary>
        Function BuildAndInsertQRCode(ByVal BookId As Integer,
                                      ByVal Id As Integer,
                                      ByVal Total As Double,
                                      ByVal Paridad As Double,
                                      ByVal VersionSAT As String,
                                      ByVal DigitalSeal As String,
                                      ByVal RFCEmisor As String,
                                      ByVal RFCReceptor As String,
                                      ByVal UUID As String,
                                      ByVal NoDecimalesCFD As Integer) As Boolean
            Try
                If BookId > 0 AndAlso Id > 0 Then
                    Dim QRCodeInfo As New CLS_QRCodeInfo
                    With QRCodeInfo
                        .ComprobanteBookId = BookId
                        .ComprobanteId = Id
                        .Direction = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas
                        .QRCode = BuildQRCode(Total, Paridad, VersionSAT, DigitalSeal, RFCEmisor, RFCReceptor, UUID, NoDecimalesCFD)
                        If .QRCode Is Nothing Then Throw New Exception("No pude generar el QRCode de esta factura.")
                    End With

                    Save(QRCodeInfo)

                    Return True
                Else
                    Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
                End If
            Catch ex As Exception
                Dim msg As String = String.Format("CLS_QRCodeBAL.BuildAndSaveQRCode: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Uses a new DAO that is not given this instance's ConnectionString and returns its
        ''' Boolean result unchanged.
        ''' </summary>
        Function VerifyQRCodeProcedure() As Boolean
            Dim DAL As New CLS_QRCodeDAO
            Return DAL.VerifyQRCodeProcedure()
        End Function

    End Class
End Namespace
