' Builds QR code images for issued invoices and withholding documents, stores them as records
' keyed by document id, book id and direction, and defines the eBook book layout those records
' live in. A typical call goes BuildAndInsertQRCode, then a BuildQRCode overload, then Save: the
' first fills the key record, the second composes a text payload from totals, RFCs, UUID and seal
' and encodes it as a BMP byte array, and Save inserts the record or updates the existing one.
' ConnectionString must be set before use, because the wrapped DAO and the DAOs and BALs created
' inside most calls read it. Most methods log failures to the console and rethrow them with the
' method name as a prefix.
Imports CFDLib.Entities.Retenciones
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.PROCNASA.BusinessLayer.CLS_Image
Imports ThoughtWorks.QRCode.Codec
Imports System.Drawing

Namespace BusinessLayer
  ''' <summary>
  ''' Business layer over CLS_QRCodeDAO that adds payload composition, QR encoding and
  ''' insert-or-update logic on top of the plain data calls.
  ''' </summary>
  Public Class CLS_QRCodeBAL

#Region "Constantes y Variables Privadas"
    ''' <summary>
    ''' Used both as the book's Name and as the template's Description in GetBookStructure.
    ''' </summary>
    Public Const BookName As String = "eFact_QRCode"

    ''' <summary>
    ''' Created in the constructor and shared by the ConnectionString property, the DeleteQRCode
    ''' overloads and Save.
    ''' </summary>
    Private m_QRCodeDAL As CLS_QRCodeDAO

    Public Const SPComprobanteQRCode As String = "usp_RPT_GetComprobanteQRCode"

    ''' <summary>
    ''' Stamped onto the template built by GetBookStructure.
    ''' </summary>
    Public Const TemplateVersion As String = "3.6.6.8"

#End Region

    ''' <summary>
    ''' Has no backing field of its own: reads and writes go straight to m_QRCodeDAL, so the value
    ''' lives in that DAO, and the methods that create new DAOs copy it from here.
    ''' </summary>
    Public Property ConnectionString As String
      Get
        Return m_QRCodeDAL.ConnectionString
      End Get
      Set(value As String)
        m_QRCodeDAL.ConnectionString = value
      End Set
    End Property

    ''' <summary>
    ''' The DAO must exist before ConnectionString is touched, because the property dereferences it.
    ''' </summary>
    Public Sub New()
      m_QRCodeDAL = New CLS_QRCodeDAO
    End Sub

    ''' <summary>
    ''' Returns the DAO's integer result unchanged; no logging or rewrapping happens here.
    ''' </summary>
    Public Function DeleteQRCode(ComprobanteInfo As CLS_ComprobanteInfo) As Integer
      Return m_QRCodeDAL.DeleteQRCode(ComprobanteInfo)
    End Function

    Public Function DeleteQRCode(BookId As Integer, Id As Integer) As Integer
      Return m_QRCodeDAL.DeleteQRCode(BookId, Id)
    End Function

    ''' <summary>
    ''' Inserta/Actualiza el QRCode de un comprobante
    ''' </summary>
    Public Function Save(QRCodeInfo As EntityObjects.CLS_QRCodeInfo) As Integer
      ' Insert or update: the existence check uses the same three keys (ComprobanteId,
      ' ComprobanteBookId, Direction) that the record carries, so a second Save for the same
      ' document and direction overwrites the stored image instead of adding a row.
      Try
        If QRCodeInfo IsNot Nothing Then
          If Not m_QRCodeDAL.QRCodeExists(QRCodeInfo.ComprobanteId, QRCodeInfo.ComprobanteBookId, QRCodeInfo.Direction) Then
            Return m_QRCodeDAL.Insert(QRCodeInfo)
          Else
            Return m_QRCodeDAL.Update(QRCodeInfo)
          End If
        Else
          ' A Nothing argument lands in the Catch below, so the caller sees the message with the
          ' "CLS_QRCodeBAL.Save: " prefix.
          Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
        End If
      Catch ex As Exception
        ' Only the message text is kept; the new Exception carries no InnerException, so the
        ' original stack trace is lost after this point.
        Dim _Error As String = String.Format("CLS_QRCodeBAL.Save: {0}", ex.Message)
        Console.WriteLine(_Error)
        Throw New Exception(_Error)
      End Try
    End Function

    Public Function GetEntityObject(Id As Integer) As EntityObjects.CLS_QRCodeInfo
      ' This uses its own DAO instance, which is given the ConnectionString set on this object.
      Dim QRCodeDAL As New CLS_QRCodeDAO
      QRCodeDAL.ConnectionString = ConnectionString
      Return QRCodeDAL.GetEntityObject(Id)
    End Function

    ''' <summary>
    ''' Looks a record up by the same three keys Save uses, on a DAO created here with this object's
    ''' ConnectionString.
    ''' </summary>
    Public Function GetEntityObject(ComprobanteId As Integer, ComprobanteBookId As Integer, Direction As CLS_ComprobanteInfo.eCFDDirection) As EntityObjects.CLS_QRCodeInfo
      Dim QRCodeDAL As New CLS_QRCodeDAO
      QRCodeDAL.ConnectionString = ConnectionString
      Return QRCodeDAL.GetEntityObject(ComprobanteId, ComprobanteBookId, Direction)
    End Function

    ''' <summary>
    ''' Construye una estructura para el ComprobanteQRCode
    ''' </summary>
    Public Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
      Try
        ' A new book starts with folio 1 as both its initial and its current folio, and is marked
        ' active.
        Dim _BookInfo As New CLS_BookInfo
        _BookInfo.ActualFolio = 1
        _BookInfo.InitialFolio = 1
        ' Reads the login of the global current user, so that user must already be set when the
        ' structure is built.
        _BookInfo.LastUser = LORVAVEX.PROCNASA.[GLOBAL].gUsuario.Login
        _BookInfo.Name = BookName
        _BookInfo.Description = "QR Code de Comprobantes"
        _BookInfo.Status = CLS_BookInfo.eStatus.Active

        ' The three template fields map one to one onto the record's key columns (ComprobanteId,
        ' ComprobanteBookId, Direction). All are mandatory numeric fields, laid out in letters A
        ' to C, Y offsets 0, 20 and 40, and tab indexes 0, 5 and 10.
        Dim _TemplateFields As New eBOOK.BusinessLayer.CLS_Template_Field_Collection
        Dim _TemplateField As New CLS_Template_Fields
        _TemplateField.Coord_X = 0
        _TemplateField.Coord_Y = 0
        _TemplateField.Description = "Comprobante Id:"
        _TemplateField.FieldName = "ComprobanteId"
        _TemplateField.FieldType = "NUMERO"
        _TemplateField.isMandatory = True
        _TemplateField.Length = 50
        _TemplateField.Letter = "A"
        _TemplateField.Read_Only = False
        _TemplateField.SectionType = "E"c
        _TemplateField.TabIndex = 0
        ' Only this first field is given a DefaultValue; the other two start without one.
        _TemplateField.DefaultValue = 1
        _TemplateFields.Add(_TemplateField)

        _TemplateField = New CLS_Template_Fields
        _TemplateField.Coord_X = 0
        _TemplateField.Coord_Y = 20
        _TemplateField.Description = "Comprobante Book Id:"
        _TemplateField.FieldName = "ComprobanteBookId"
        _TemplateField.FieldType = "NUMERO"
        _TemplateField.isMandatory = True
        _TemplateField.Length = 50
        _TemplateField.Letter = "B"
        _TemplateField.Read_Only = False
        _TemplateField.SectionType = "E"c
        _TemplateField.TabIndex = 5
        _TemplateFields.Add(_TemplateField)

        _TemplateField = New CLS_Template_Fields
        _TemplateField.Coord_X = 0
        _TemplateField.Coord_Y = 40
        _TemplateField.Description = "Dirección CFD"
        _TemplateField.FieldName = "Direction"
        _TemplateField.FieldType = "NUMERO"
        _TemplateField.isMandatory = True
        _TemplateField.Length = 50
        _TemplateField.Letter = "C"
        _TemplateField.Read_Only = False
        _TemplateField.SectionType = "E"c
        _TemplateField.TabIndex = 10
        _TemplateFields.Add(_TemplateField)

        ' The template is named after the book and versioned with TemplateVersion, then wrapped in
        ' the book structure along with the caller's assembly name.
        Dim _Template As New CLS_Template
        _Template.Description = _BookInfo.Name
        _Template.Fields = _TemplateFields
        _Template.Version = TemplateVersion

        Return New CLS_BookStructure(AssemblyName, _BookInfo, "Book de QRCodes de los comprobantes.", _Template)
      Catch ex As Exception
        Dim _Error As String = String.Format("CLS_QRCodeBAL.GetConfiguracionBookStructure: {0}", ex.Message)
        Console.WriteLine(_Error)
        Throw New Exception(_Error)
      End Try
    End Function

    ''' <summary>
    ''' Shared, so it needs no instance; it runs on a DAO created here, with no ConnectionString
    ''' assigned in this method.
    ''' </summary>
    Public Shared Sub AlterTableFieldQRCode()
      Dim QRCodeDAL As New CLS_QRCodeDAO
      QRCodeDAL.AlterTableFieldQRCode()
    End Sub

    ''' <summary>
    ''' Construye el código QR
    ''' </summary>
    Public Function BuildQRCode(ComprobanteInfo As CLS_ComprobanteInfo) As Byte()
      Try
        Dim _URLProvSat As String = "https://verificacfdi.facturaelectronica.sat.gob.mx/default.aspx"
        Dim _CompaDAO As New CLS_CompaniaDAO
        _CompaDAO.ConnectionString = ConnectionString
        ' The company record supplies the issuer RFC (re) for both payload forms below.
        Dim _CompaniaInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = _CompaDAO.GetCompaniaInfo
        Dim _GeneralConfigBAL As New CLS_GeneralConfigBAL
        _GeneralConfigBAL.ConnectionString = ConnectionString
        Dim _GeneralConfigInfo As CLS_GeneralConfigInfo = _GeneralConfigBAL.LoadGeneralConfiguracion()
        Dim _NoDecimalesCFD As Integer = 2
        ' Converts the total by the exchange rate, and a rate of 0 is treated as 1. For example,
        ' Total 1160 with Paridad 20 gives 58, while with Paridad 0 it stays 1160.
        Dim _TotComp As Double = ComprobanteInfo.Total / IIf(ComprobanteInfo.Paridad = 0, 1, ComprobanteInfo.Paridad)
        If _GeneralConfigInfo IsNot Nothing Then
          ' Configured decimals are used only from 0 to 9; with no configuration, or a value out
          ' of range, the default of 2 stays.
          If _GeneralConfigInfo.NoDecimalesCFD >= 0 AndAlso _GeneralConfigInfo.NoDecimalesCFD < 10 Then
            _NoDecimalesCFD = _GeneralConfigInfo.NoDecimalesCFD
          End If
        End If

        Dim _Data As String
        ' Versions 3.2 and 3.3 get the full verification URL with id first and the fe parameter;
        ' every other version, or a missing configuration, gets only a query string that starts
        ' with "?".
        If _GeneralConfigInfo IsNot Nothing AndAlso (_GeneralConfigInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI32 OrElse _
           _GeneralConfigInfo.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.CFDI33) Then
          ' Example with 2 decimals: a total of 58.129 becomes Math.Round 58.13, which the format
          ' string writes as "58.130000". fe takes the last eight characters of the seal, so a
          ' seal shorter than eight characters makes Substring throw, and the Catch rewraps that
          ' error.
          _Data = String.Format("{0}?id={1}&re={2}&rr={3}&tt={4}&fe={5}", _URLProvSat, ComprobanteInfo.UUID, _CompaniaInfo.Rfc,
                            ComprobanteInfo.ReceptorRfc, Format(Math.Round(_TotComp, _NoDecimalesCFD), "#########0.000000"), ComprobanteInfo.DigitalSeal.Substring(ComprobanteInfo.DigitalSeal.Length - 8))
        Else
          ' The short form has no fe parameter and puts id last, so the seal is not needed on this
          ' path.
          _Data = String.Format("?re={0}&rr={1}&tt={2}&id={3}", _CompaniaInfo.Rfc,
                            ComprobanteInfo.ReceptorRfc, Format(Math.Round(_TotComp, _NoDecimalesCFD), "#########0.000000"), ComprobanteInfo.UUID)

        End If

        ' Byte mode encodes the UTF-8 bytes of the payload as they are. Error correction level Q
        ' lets the code be read with about a quarter of it damaged. Scale 7 draws each module 7
        ' pixels wide. These settings are repeated in every BuildQRCode overload.
        Dim _QRCodeEncoder As New QRCodeEncoder
        _QRCodeEncoder.QRCodeEncodeMode = QRCodeEncoder.ENCODE_MODE.BYTE
        _QRCodeEncoder.QRCodeErrorCorrect = QRCodeEncoder.ERROR_CORRECTION.Q
        _QRCodeEncoder.QRCodeVersion = 0
        _QRCodeEncoder.QRCodeScale = 7

        ' ConvertImageToByteArray turns the encoder's bitmap into BMP-format bytes, and those
        ' bytes are what Save stores.
        Return ConvertImageToByteArray(_QRCodeEncoder.Encode(_Data, System.Text.Encoding.UTF8), Imaging.ImageFormat.Bmp)

      Catch ex As Exception
        Dim _Error As String = String.Format("CLS_QRCodeBAL.BuildQRCode: {0}", ex.Message)
        Console.WriteLine(_Error)
        Throw New Exception(_Error)
      End Try
    End Function

    ''' <summary>
    ''' Withholding-document variant: it has no exchange-rate division and no version check, and it
    ''' always emits the short query-string form.
    ''' </summary>
    Public Function BuildQRCode(ComprobanteInfo As RetencionesEntity) As Byte()
      Try
        Dim _CompaDAO As New CLS_CompaniaDAO
        _CompaDAO.ConnectionString = ConnectionString
        Dim _CompaniaInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = _CompaDAO.GetCompaniaInfo
        Dim _GeneralConfigBAL As New CLS_GeneralConfigBAL
        _GeneralConfigBAL.ConnectionString = ConnectionString
        Dim _GeneralConfigInfo As CLS_GeneralConfigInfo = _GeneralConfigBAL.LoadGeneralConfiguracion()
        Dim _NoDecimalesCFD As Integer = 2
        ' Takes the total operation amount as it is; the decimal rule below is the same 0 to 9
        ' rule the invoice overload applies.
        Dim _TotComp As Double = ComprobanteInfo.Totales.MontoTotOperacion

        Dim _Data As String = ""
        If _GeneralConfigInfo IsNot Nothing Then
          If _GeneralConfigInfo.NoDecimalesCFD >= 0 AndAlso _GeneralConfigInfo.NoDecimalesCFD < 10 Then
            _NoDecimalesCFD = _GeneralConfigInfo.NoDecimalesCFD
          End If
        End If

        ' Uppercasing makes the match case-insensitive, so "nacional" also matches; any other
        ' value sends the receptor down the foreign branch, which uses nr.
        If String.Equals(ComprobanteInfo.Receptor.Nacionalidad.ToUpper(), "NACIONAL") Then
          ' IIf evaluates both arguments, and when the national receptor RFC is Nothing or empty
          ' the fixed literal RFC is used in its place.
          _Data = String.Format("?re={0}&rr={1}&tt={2}&id={3}", _CompaniaInfo.Rfc, IIf(Not String.IsNullOrEmpty(ComprobanteInfo.Receptor.Nacional.RFCRecep), ComprobanteInfo.Receptor.Nacional.RFCRecep, "XAXX010101000"), Format(Math.Round(_TotComp, _NoDecimalesCFD), "#########0.000000"), ComprobanteInfo.Retenciones.UUID)
        Else
          ' Foreign receptors are identified by their tax registration number under nr instead of
          ' an rr RFC.
          _Data = String.Format("?re={0}&nr={1}&tt={2}&id={3}", _CompaniaInfo.Rfc, ComprobanteInfo.Receptor.Extranjero.NumRegIdTrib, Format(Math.Round(_TotComp, _NoDecimalesCFD), "#########0.000000"), ComprobanteInfo.Retenciones.UUID)
        End If

        Dim _QRCodeEncoder As New QRCodeEncoder
        _QRCodeEncoder.QRCodeEncodeMode = QRCodeEncoder.ENCODE_MODE.BYTE
        _QRCodeEncoder.QRCodeErrorCorrect = QRCodeEncoder.ERROR_CORRECTION.Q
        _QRCodeEncoder.QRCodeVersion = 0
        _QRCodeEncoder.QRCodeScale = 7

        Return ConvertImageToByteArray(_QRCodeEncoder.Encode(_Data, System.Text.Encoding.UTF8), Imaging.ImageFormat.Bmp)

      Catch ex As Exception
        Dim _Error As String = String.Format("CLS_QRCodeBAL.BuildQRCode: {0}", ex.Message)
        Console.WriteLine(_Error)
        Throw New Exception(_Error)
      End Try
    End Function

    ''' <summary>
    ''' Construye el código QR
    ''' </summary>
    Public Function BuildQRCode(Total As Double, Paridad As Double, VersionSAT As String, DigitalSeal As String,
                                RFC As String, UUID As String, NoDecimalesCFD As Integer) As Byte()
      ' Parameter-driven variant: the decimals come from the caller and go straight to Math.Round,
      ' which throws for values outside 0 to 15, and the Catch rewraps that error.
      Try
        Dim _URLProvSat As String = "https://verificacfdi.facturaelectronica.sat.gob.mx/default.aspx"
        Dim _CompaDAO As New CLS_CompaniaDAO
        _CompaDAO.ConnectionString = ConnectionString
        Dim _CompaniaInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = _CompaDAO.GetCompaniaInfo
        Dim _NoDecimalesCFD As Integer = NoDecimalesCFD
        Dim _TotComp As Double = Total / IIf(Paridad = 0, 1, Paridad)

        Dim _Data As String
        ' Exact string comparison: only "3.3" gets the full form here, so "3.2", "3.30" or Nothing
        ' all fall to the short form. This differs from the configuration-based overload, which
        ' also treats 3.2 as full.
        If VersionSAT = "3.3" Then
          ' The issuer RFC comes from the company record in the database, while the receptor RFC
          ' comes from the RFC parameter.
          _Data = String.Format("{0}?id={1}&re={2}&rr={3}&tt={4}&fe={5}", _URLProvSat, UUID, _CompaniaInfo.Rfc, RFC,
                                Format(Math.Round(_TotComp, _NoDecimalesCFD), "#########0.000000"), DigitalSeal.Substring(DigitalSeal.Length - 8))
        Else
          _Data = String.Format("?re={0}&rr={1}&tt={2}&id={3}", _CompaniaInfo.Rfc, RFC,
                                Format(Math.Round(_TotComp, _NoDecimalesCFD), "#########0.000000"), UUID)
        End If

        Dim _QRCodeEncoder As New QRCodeEncoder
        _QRCodeEncoder.QRCodeEncodeMode = QRCodeEncoder.ENCODE_MODE.BYTE
        _QRCodeEncoder.QRCodeErrorCorrect = QRCodeEncoder.ERROR_CORRECTION.Q
        _QRCodeEncoder.QRCodeVersion = 0
        _QRCodeEncoder.QRCodeScale = 7

        Return ConvertImageToByteArray(_QRCodeEncoder.Encode(_Data, System.Text.Encoding.UTF8), Imaging.ImageFormat.Bmp)

      Catch ex As Exception
        Dim _Error As String = String.Format("CLS_QRCodeBAL.BuildQRCode: {0}", ex.Message)
        Console.WriteLine(_Error)
        Throw New Exception(_Error)
      End Try
    End Function


    ''' <summary>
    ''' Same as the previous overload, except that both issuer and receptor RFCs come from the
    ''' caller, so the payload does not depend on the stored company record.
    ''' </summary>
    Public Function BuildQRCode(Total As Double, Paridad As Double, VersionSAT As String, DigitalSeal As String,
                                RFCEmisor As String, RFCReceptor As String, UUID As String, NoDecimalesCFD As Integer) As Byte()
      Try
        Dim _URLProvSat As String = "https://verificacfdi.facturaelectronica.sat.gob.mx/default.aspx"
        Dim _CompaDAO As New CLS_CompaniaDAO
        _CompaDAO.ConnectionString = ConnectionString
        Dim _CompaniaInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = _CompaDAO.GetCompaniaInfo
        Dim _NoDecimalesCFD As Integer = NoDecimalesCFD
        Dim _TotComp As Double = Total / IIf(Paridad = 0, 1, Paridad)

        Dim _Data As String
        If VersionSAT = "3.3" Then
          _Data = String.Format("{0}?id={1}&re={2}&rr={3}&tt={4}&fe={5}", _URLProvSat, UUID, RFCEmisor, RFCReceptor,
                                Format(Math.Round(_TotComp, _NoDecimalesCFD), "#########0.000000"), DigitalSeal.Substring(DigitalSeal.Length - 8))
        Else
          _Data = String.Format("?re={0}&rr={1}&tt={2}&id={3}", RFCEmisor, RFCReceptor,
                                Format(Math.Round(_TotComp, _NoDecimalesCFD), "#########0.000000"), UUID)
        End If

        Dim _QRCodeEncoder As New QRCodeEncoder
        _QRCodeEncoder.QRCodeEncodeMode = QRCodeEncoder.ENCODE_MODE.BYTE
        _QRCodeEncoder.QRCodeErrorCorrect = QRCodeEncoder.ERROR_CORRECTION.Q
        _QRCodeEncoder.QRCodeVersion = 0
        _QRCodeEncoder.QRCodeScale = 7

        Return ConvertImageToByteArray(_QRCodeEncoder.Encode(_Data, System.Text.Encoding.UTF8), Imaging.ImageFormat.Bmp)

      Catch ex As Exception
        Dim _Error As String = String.Format("CLS_QRCodeBAL.BuildQRCode: {0}", ex.Message)
        Console.WriteLine(_Error)
        Throw New Exception(_Error)
      End Try
    End Function


    ''' <summary>
    ''' Construye '"y guarda" el código QR
    ''' </summary>
    Public Function BuildAndInsertQRCode(ComprobanteInfo As CLS_ComprobanteInfo) As Boolean
      ' Every BuildAndInsertQRCode overload returns True on success and throws on any failure; it
      ' never returns False.
      Try
        If ComprobanteInfo IsNot Nothing Then
          Dim QRCodeInfo As New EntityObjects.CLS_QRCodeInfo
          QRCodeInfo.ComprobanteBookId = ComprobanteInfo.ComprobanteBookId
          QRCodeInfo.ComprobanteId = ComprobanteInfo.Id
          ' Always stored as an issued-invoice record, and the direction is part of the key Save
          ' uses to decide between insert and update.
          QRCodeInfo.Direction = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas
          QRCodeInfo.QRCode = BuildQRCode(ComprobanteInfo)

          ' Turns a Nothing image into an error, so Save is never asked to store a record without
          ' a QR code.
          If QRCodeInfo.QRCode Is Nothing Then
            Throw New Exception("No pude generar el QRCode de esta factura.")
          End If

          ' Save's own errors arrive here already prefixed, so the rethrown message carries both
          ' the BuildAndSaveQRCode prefix and the Save prefix.
          Save(QRCodeInfo)
          Return True
        Else
          Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
        End If
      Catch ex As Exception
        Dim _Error As String = String.Format("CLS_QRCodeBAL.BuildAndSaveQRCode: {0}", ex.Message)
        Console.WriteLine(_Error)
        Throw New Exception(_Error)
      End Try
    End Function

    ''' <summary>
    ''' Keys come from the withholding document's own book and id, and the QR payload comes from the
    ''' withholding BuildQRCode overload.
    ''' </summary>
    Public Function BuildAndInsertQRCode(ComprobanteInfo As RetencionesEntity) As Boolean
      Try
        If ComprobanteInfo IsNot Nothing Then
          Dim QRCodeInfo As New EntityObjects.CLS_QRCodeInfo
          QRCodeInfo.ComprobanteBookId = ComprobanteInfo.Retenciones.BookId
          QRCodeInfo.ComprobanteId = ComprobanteInfo.Retenciones.Id
          QRCodeInfo.Direction = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas
          QRCodeInfo.QRCode = BuildQRCode(ComprobanteInfo)

          If QRCodeInfo.QRCode Is Nothing Then
            Throw New Exception("No pude generar el QRCode de esta factura.")
          End If

          Save(QRCodeInfo)
          Return True
        Else
          Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
        End If
      Catch ex As Exception
        Dim _Error As String = String.Format("CLS_QRCodeBAL.BuildAndSaveQRCode: {0}", ex.Message)
        Console.WriteLine(_Error)
        Throw New Exception(_Error)
      End Try
    End Function

    ''' <summary>
    ''' Construye '"y guarda" el código QR
    ''' </summary>
    Public Function BuildAndInsertQRCode(ComprobanteBookId As Integer, ComprobanteId As Integer) As Boolean
      Try
        ' Both ids must be positive, so zero or negative ids throw the missing-parameters error
        ' before any lookup happens.
        If ComprobanteBookId > 0 AndAlso ComprobanteId > 0 Then
          Dim _BOComp As New CLS_ComprobanteBAL
          Dim _Comp As New CLS_ComprobanteInfo
          _Comp.Id = ComprobanteId
          _Comp.ComprobanteBookId = ComprobanteBookId

          ' Loads the full invoice from the two ids, because the payload needs its total, rate,
          ' UUID, receptor RFC and seal.
          _Comp = _BOComp.GetComprobante(_Comp)

          Dim QRCodeInfo As New EntityObjects.CLS_QRCodeInfo
          ' The record keys come from the parameters, not from the loaded invoice, so they match
          ' what the caller asked for.
          QRCodeInfo.ComprobanteBookId = ComprobanteBookId
          QRCodeInfo.ComprobanteId = ComprobanteId
          QRCodeInfo.Direction = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas
          QRCodeInfo.QRCode = BuildQRCode(_Comp)

          If QRCodeInfo.QRCode Is Nothing Then
            Throw New Exception("No pude generar el QRCode de esta factura.")
          End If

          Save(QRCodeInfo)
          Return True
        Else
          Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
        End If
      Catch ex As Exception
        Dim _Error As String = String.Format("CLS_QRCodeBAL.BuildAndSaveQRCode: {0}", ex.Message)
        Console.WriteLine(_Error)
        Throw New Exception(_Error)
      End Try
    End Function

    ''' <summary>
    ''' Construye '"y guarda" el código QR
    ''' </summary>
    Public Function BuildAndInsertQRCode(BookId As Integer, Id As Integer, Total As Double, Paridad As Double, VersionSAT As String, DigitalSeal As String,
                                RFC As String, UUID As String, NoDecimalesCFD As Integer) As Boolean
      Try
        ' Positive ids are required; the remaining values are passed unchecked to the
        ' seven-argument BuildQRCode, which takes the issuer RFC from the company record.
        If BookId > 0 AndAlso Id > 0 Then
          Dim QRCodeInfo As New EntityObjects.CLS_QRCodeInfo
          QRCodeInfo.ComprobanteBookId = BookId
          QRCodeInfo.ComprobanteId = Id
          QRCodeInfo.Direction = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas
          QRCodeInfo.QRCode = BuildQRCode(Total, Paridad, VersionSAT, DigitalSeal, RFC,
                                          UUID, NoDecimalesCFD)

          If QRCodeInfo.QRCode Is Nothing Then
            Throw New Exception("No pude generar el QRCode de esta factura.")
          End If

          Save(QRCodeInfo)
          Return True
        Else
          Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
        End If
      Catch ex As Exception
        Dim _Error As String = String.Format("CLS_QRCodeBAL.BuildAndSaveQRCode: {0}", ex.Message)
        Console.WriteLine(_Error)
        Throw New Exception(_Error)
      End Try
    End Function

    ''' <summary>
    ''' Ten-argument form that forwards both RFCs, so no company lookup decides the re value.
    ''' </summary>
    Public Function BuildAndInsertQRCode(BookId As Integer, Id As Integer, Total As Double, Paridad As Double, VersionSAT As String, DigitalSeal As String,
                                         RFCEmisor As String, RFCReceptor As String, UUID As String, NoDecimalesCFD As Integer) As Boolean
      Try
        If BookId > 0 AndAlso Id > 0 Then
          Dim QRCodeInfo As New EntityObjects.CLS_QRCodeInfo
          QRCodeInfo.ComprobanteBookId = BookId
          QRCodeInfo.ComprobanteId = Id
          QRCodeInfo.Direction = CLS_ComprobanteInfo.eCFDDirection.FacturasEmitidas
          QRCodeInfo.QRCode = BuildQRCode(Total, Paridad, VersionSAT, DigitalSeal, RFCEmisor,
                                          RFCReceptor, UUID, NoDecimalesCFD)

          If QRCodeInfo.QRCode Is Nothing Then
            Throw New Exception("No pude generar el QRCode de esta factura.")
          End If

          Save(QRCodeInfo)
          Return True
        Else
          Throw New Exception("No recibí los parámetros necesarios para ejecutar esta función.")
        End If
      Catch ex As Exception
        Dim _Error As String = String.Format("CLS_QRCodeBAL.BuildAndSaveQRCode: {0}", ex.Message)
        Console.WriteLine(_Error)
        Throw New Exception(_Error)
      End Try
    End Function

    ''' <summary>
    ''' Verifica y/o Construye el objeto ADO.net del ComprobanteQRCode
    ''' </summary>
    Public Function VerifyQRCodeProcedure() As Boolean
      ' Delegates the check to a DAO created here, without assigning this object's
      ' ConnectionString, and returns its Boolean result.
      Dim _DAL As New CLS_QRCodeDAO
      Return _DAL.VerifyQRCodeProcedure()
    End Function

  End Class
End Namespace
