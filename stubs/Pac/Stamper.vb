' Stand-in's stamp: checks a sealed CFDI 4.0 or retention 2.0 (its NoCertificado is the number of the certificate it
' carries, its seal is that certificate's SHA-256 signature of its original string) and adds tfd:TimbreFiscalDigital 1.1, signed with
' the stand-in's own key (DATADIR/pac.key, made on first start), recording the UUID in the store.
Imports System.Configuration
Imports Org.BouncyCastle.Crypto
Imports Org.BouncyCastle.Crypto.Generators
Imports Org.BouncyCastle.OpenSsl
Imports Org.BouncyCastle.Security

Public Module Stamper
    Private ReadOnly Tfd As XNamespace = "http://www.sat.gob.mx/TimbreFiscalDigital"
    Private ReadOnly Xsi As XNamespace = "http://www.w3.org/2001/XMLSchema-instance"
    Private Key As AsymmetricCipherKeyPair
    Private Store As UuidStore

    Public Sub Open(dataDir As String)
        Store = New UuidStore(dataDir)
        Dim keyFile = Path.Combine(dataDir, "pac.key")
        If File.Exists(keyFile) Then
            Using reader As New StreamReader(keyFile)
                Key = CType(New PemReader(reader).ReadObject(), AsymmetricCipherKeyPair)
            End Using
        Else
            Dim gen As New RsaKeyPairGenerator()
            gen.Init(New KeyGenerationParameters(New SecureRandom(), 2048))
            Key = gen.GenerateKeyPair()
            Using writer As New StreamWriter(keyFile)
                Dim pem As New PemWriter(writer)
                pem.WriteObject(Key.Private)
            End Using
        End If
    End Sub

    Public Function Stamp(xml As String) As String
        Dim doc = XDocument.Parse(xml)
        Dim cfdi = doc.Root
        Dim retencion = Retenciones.Is20(cfdi)
        ' Only the version, the certificate number and the seal are checked; a PAC also validates
        ' the document against SAT's schema and rules before stamping it.
        If Not retencion AndAlso (cfdi.Name.LocalName <> "Comprobante" OrElse CStr(cfdi.Attribute("Version")) <> "4.0") Then Throw New InvalidOperationException("El documento no es un CFDI 4.0 ni de retenciones 2.0.")
        Dim cert As Org.BouncyCastle.X509.X509Certificate
        Try
            cert = New Org.BouncyCastle.X509.X509CertificateParser().ReadCertificate(Convert.FromBase64String(CStr(cfdi.Attribute("Certificado"))))
        Catch ex As Exception
            cert = Nothing
        End Try
        If cert Is Nothing Then Throw New InvalidOperationException("El atributo Certificado no contiene un certificado válido.")
        Dim number = Encoding.ASCII.GetString(cert.SerialNumber.ToByteArrayUnsigned())
        If CStr(cfdi.Attribute("NoCertificado")) <> number Then
            Throw New InvalidOperationException(String.Format("El NoCertificado {0} no corresponde al certificado del comprobante ({1}).", CStr(cfdi.Attribute("NoCertificado")), number))
        End If
        Dim sello = CStr(cfdi.Attribute("Sello"))
        Dim verifier = SignerUtilities.GetSigner("SHA256WITHRSA")
        verifier.Init(False, cert.GetPublicKey())
        Dim chain = Encoding.UTF8.GetBytes(If(retencion, Retenciones.Build(cfdi), OriginalString.Build(cfdi)))
        verifier.BlockUpdate(chain, 0, chain.Length)
        Dim valid As Boolean
        Try
            valid = Not String.IsNullOrEmpty(sello) AndAlso verifier.VerifySignature(Convert.FromBase64String(sello))
        Catch ex As FormatException
            valid = False
        End Try
        If Not valid Then Throw New InvalidOperationException("El sello del comprobante no es válido: no corresponde a su cadena original con el certificado que contiene.")

        Dim ns = cfdi.Name.Namespace
        Dim uuid = Guid.NewGuid().ToString().ToUpperInvariant()
        Dim fecha = Date.Now.ToString("yyyy-MM-ddTHH:mm:ss")
        Dim rfcProv = ConfigurationManager.AppSettings("RfcProvCertif")
        Dim noCertSat = ConfigurationManager.AppSettings("NoCertificadoSAT")
        Dim signer = SignerUtilities.GetSigner("SHA256WITHRSA")
        signer.Init(True, Key.Private)
        Dim tfdChain = Encoding.UTF8.GetBytes(String.Format("||1.1|{0}|{1}|{2}|{3}|{4}||", uuid, fecha, rfcProv, sello, noCertSat))
        signer.BlockUpdate(tfdChain, 0, tfdChain.Length)
        Dim timbre As New XElement(Tfd + "TimbreFiscalDigital",
            New XAttribute(XNamespace.Xmlns + "tfd", Tfd.NamespaceName),
            New XAttribute(Xsi + "schemaLocation", "http://www.sat.gob.mx/TimbreFiscalDigital http://www.sat.gob.mx/sitio_internet/cfd/TimbreFiscalDigital/TimbreFiscalDigitalv11.xsd"),
            New XAttribute("Version", "1.1"), New XAttribute("UUID", uuid), New XAttribute("FechaTimbrado", fecha),
            New XAttribute("RfcProvCertif", rfcProv), New XAttribute("SelloCFD", sello), New XAttribute("NoCertificadoSAT", noCertSat),
            New XAttribute("SelloSAT", Convert.ToBase64String(signer.GenerateSignature())))
        ' A document that already carries a TimbreFiscalDigital gets a second one beside it, where
        ' a PAC rejects a document stamped before.
        Dim complemento = cfdi.Element(ns + "Complemento")
        If complemento Is Nothing Then
            complemento = New XElement(ns + "Complemento")
            Dim addenda = cfdi.Element(ns + "Addenda")
            If addenda Is Nothing Then cfdi.Add(complemento) Else addenda.AddBeforeSelf(complemento)
        End If
        complemento.Add(timbre)
        Dim parties = If(retencion, Retenciones.Parties(cfdi), {CStr(cfdi.Element(ns + "Emisor").Attribute("Rfc")), CStr(cfdi.Element(ns + "Receptor").Attribute("Rfc")), CStr(cfdi.Attribute("Total"))})
        Store.Add(uuid, parties(0), parties(1), parties(2), fecha)
        Return "<?xml version=""1.0"" encoding=""UTF-8""?>" & cfdi.ToString(SaveOptions.DisableFormatting)
    End Function
End Module
