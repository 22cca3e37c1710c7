' Holds one e-mail template: sender display name, address, subject, HTML body, which attachments
' to include and which sending route to use, each backed by a private field with a default. FindBy
' compares templates by OperationType alone. The nested FieldName class maps each property to its
' stored column name, with Id stored as num_doc. Three GetDefaultEmailBody functions build the
' fixed HTML message with a StringBuilder, and the 2022 variant supplies the initial Body when an
' instance is created.
Imports System.Text

Namespace EntityObjects



Public Class CLS_MailTemplateInfo

	Public Property Id() As Integer
        Get
            Return m_ID
        End Get
        Set(ByVal Value As Integer)
            m_ID = Value
        End Set
	End Property
	Private m_ID As Integer = 0

	Public Property OperationType() As Integer
        Get
            Return m_OperationType
        End Get
        Set(ByVal Value As Integer)
            m_OperationType = Value
        End Set
	End Property
	''' <summary>
	''' OperationType is the only value FindBy compares, so it acts as the lookup key for templates.
	''' </summary>
	Private m_OperationType As Integer = 0

	Public Property DisplayName() As String
        Get
            Return m_DisplayName
        End Get
        Set(ByVal Value As String)
            m_DisplayName = Value
        End Set
	End Property
	''' <summary>
	''' A fixed sender name and subject apply until a caller sets them; Email starts empty.
	''' </summary>
	Private m_DisplayName As String = "Facturak"

	Public Property Email() As String
        Get
            Return m_Email
        End Get
        Set(ByVal Value As String)
            m_Email = Value
        End Set
	End Property
	Private m_Email As String = ""

	Public Property Subject() As String
        Get
            Return m_Subject
        End Get
        Set(ByVal Value As String)
            m_Subject = Value
        End Set
	End Property
	Private m_Subject As String = "Factura Electronica"

	Public Property Body() As String
        Get
            Return m_body
        End Get
        Set(ByVal Value As String)
            m_body = Value
        End Set
	End Property
	''' <summary>
	''' The field initializer calls GetDefaultEmailBody2022 while the instance is being constructed,
	''' so every new template already carries the full default HTML. Its footer year comes from the
	''' clock at that moment, so a template kept across a year change keeps the older year.
	''' </summary>
	Private m_body As String = GetDefaultEmailBody2022()

	Public Property SendPdfFile() As Boolean
        Get
            Return m_SendPdfFile
        End Get
        Set(ByVal Value As Boolean)
            m_SendPdfFile = Value
        End Set
	End Property
	''' <summary>
	''' PDF and XML attachments are both on by default; callers turn them off per template.
	''' </summary>
	Private m_SendPdfFile As Boolean = True

	Public Property SendXmlFile() As Boolean
        Get
            Return m_SendXmlFile
        End Get
        Set(ByVal Value As Boolean)
            m_SendXmlFile = Value
        End Set
	End Property
	Private m_SendXmlFile As Boolean = True

	Public Property SendIdReport() As Integer
        Get
            Return m_SendIdReport
        End Get
        Set(ByVal Value As Integer)
            m_SendIdReport = Value
        End Set
	End Property
	Private m_SendIdReport As Integer = 0

	Public Property SendByWebService() As Boolean
        Get
            Return m_SendByWebService
        End Get
        Set(ByVal Value As Boolean)
            m_SendByWebService = Value
        End Set
	End Property
	''' <summary>
	''' Both alternative sending routes start off, so a fresh template uses neither until one is
	''' set.
	''' </summary>
	Private m_SendByWebService As Boolean = False

	Public Property SendByOutlook() As Boolean
        Get
            Return m_SendByOutlook
        End Get
        Set(ByVal Value As Boolean)
            m_SendByOutlook = Value
        End Set
	End Property
	Private m_SendByOutlook As Boolean = False


    Public Sub New()
    End Sub

	''' <summary>
	''' Returns True when the other template has the same OperationType, whatever its Id or content.
	''' Its shape fits Predicate(Of CLS_MailTemplateInfo), so key.FindBy can be passed with
	''' AddressOf to List.Find, which returns the first template for that operation.
	''' </summary>
	Public Function FindBy(ByVal TemplateInfo As CLS_MailTemplateInfo) As Boolean
        Return (TemplateInfo.OperationType = Me.OperationType)
	End Function

    ''' <summary>
    ''' Column names used to store and read each property; only Id differs from its property name,
    ''' mapping to num_doc.
    ''' </summary>
    Public Class FieldName
        Public Const Id As String = "num_doc"
        Public Const OperationType As String = "OperationType"
        Public Const DisplayName As String = "DisplayName"
        Public Const Email As String = "Email"
        Public Const Subject As String = "Subject"
        Public Const Body As String = "Body"
        Public Const SendPdfFile As String = "SendPdfFile"
        Public Const SendXmlFile As String = "SendXmlFile"
        Public Const SendIdReport As String = "SendIdReport"
        Public Const SendByWebService As String = "SendByWebService"
        Public Const SendByOutlook As String = "SendByOutlook"
    End Class

	''' <summary>
	''' Declared without a return type, so it returns Object holding the HTML string. This variant
	''' also carries a second link, to SAT's XML structure page, and the final Trim strips the
	''' trailing space and line break.
	''' </summary>
	Public Function GetDefaultEmailBody()
        Dim html As New StringBuilder
        ' Each fragment goes through AppendFormat, and the {0} slot adds a space and a CRLF after
        ' it. Because every piece is a format string, any literal brace added to the text must be
        ' doubled.
        html.AppendFormat("<BR><B><P ALIGN=center><FONT FACE=""verdana"" width=""800"" color=##0080FF>EL ARCHIVO ANEXO ES UN COMPROBANTE FISCAL DIGITAL.</B><BR><BR> {0}", vbCrLf)
        html.AppendFormat("<BR><BR> {0}", vbCrLf)
        html.AppendFormat("<TABLE BORDER=0 WIDTH=800> {0}", vbCrLf)
        html.AppendFormat("<TD WIDTH=800 Align=center> {0}", vbCrLf)
        html.AppendFormat("<FONT FACE=""verdana"" SIZE=2 color=##0080FF><P ALIGN=center> {0}", vbCrLf)
        html.AppendFormat("Anexo a este mensaje le estamos enviando un comprobante fiscal digital.<BR><BR> {0}", vbCrLf)
        html.AppendFormat("Si desea consultar la validez del folio de éste comprobante fiscal digital podrá ingresar a la página del SAT en la dirección: <A HREF='https://tramitesdigitales.sat.gob.mx/Sicofi.ValidacionCFD/'>https://tramitesdigitales.sat.gob.mx/Sicofi.ValidacionCFD/</A><BR><BR> {0}", vbCrLf)
        html.AppendFormat("Si desea validar la estructura del archivo xml, puede validarlo en este link: <A HREF='http://www.sat.gob.mx/sitio_internet/e_sat/comprobantes_fiscales/15_15565.html'>http://www.sat.gob.mx/sitio_internet/e_sat/comprobantes_fiscales/15_15565.html</A><BR><BR> {0}", vbCrLf)
        html.AppendFormat("Para visualizar e imprimir su comprobante fiscal digital, es necesario que abra la representación gráfica del documento que se encuentra en formato PDF y que también viene anexo a éste correo.<BR><HR width=""800"" noshade><BR> {0}", vbCrLf)
        html.AppendFormat("<P ALIGN=center> {0}", vbCrLf)
        html.AppendFormat("<A HREF='http://www.comprobantes.example'> {0}", vbCrLf)
        html.AppendFormat("<IMG SRC=""http://www.comprobantes.example/images/logoSmall.gif"" WIDTH=140 HEIGHT=60 ALT=""Facturación Electrónica en tu oficina"" ALIGN=middle BORDER=0></A> {0}", vbCrLf)
        html.AppendFormat("<A HREF='http://www.gs1mexico.org/site/'> {0}", vbCrLf)
        html.AppendFormat("<IMG SRC=""http://www.comprobantes.example/images/FE.jpg"" WIDTH=200 HEIGHT=100 ALT=""Solución Validada por GS1 México"" ALIGN=middle BORDER=0></A> {0}", vbCrLf)
        html.AppendFormat("</FONT> {0}", vbCrLf)
        ' Here {0} is the line break and {1} is the current year, so the footer shows whatever
        ' Now.Year reports when the body is built.
        html.AppendFormat("<B><P ALIGN=right><FONT FACE=""verdana"" color=#BDBDBD size=1><SUP>©</SUP> {1} Ejemplo Sistemas. Todos los derechos Reservados</B><BR><BR> {0}", vbCrLf, Now.Year)
        html.AppendFormat("</TD> {0}", vbCrLf)
        html.AppendFormat("</TABLE> {0}", vbCrLf)
        Return html.ToString.Trim
    End Function

    ''' <summary>
    ''' Same markup as GetDefaultEmailBody, fragment for fragment, but returned without Trim, so the
    ''' text ends with a space and a CRLF.
    ''' </summary>
    Public Function GetDefaultEmailBody2012()

        Dim html As New StringBuilder
        html.AppendFormat("<BR><B><P ALIGN=center><FONT FACE=""verdana"" width=""800"" color=##0080FF>EL ARCHIVO ANEXO ES UN COMPROBANTE FISCAL DIGITAL.</B><BR><BR> {0}", vbCrLf)
        html.AppendFormat("<BR><BR> {0}", vbCrLf)
        html.AppendFormat("<TABLE BORDER=0 WIDTH=800> {0}", vbCrLf)
        html.AppendFormat("<TD WIDTH=800 Align=center> {0}", vbCrLf)
        html.AppendFormat("<FONT FACE=""verdana"" SIZE=2 color=##0080FF><P ALIGN=center> {0}", vbCrLf)
        html.AppendFormat("Anexo a este mensaje le estamos enviando un comprobante fiscal digital.<BR><BR> {0}", vbCrLf)
        html.AppendFormat("Si desea consultar la validez del folio de éste comprobante fiscal digital podrá ingresar a la página del SAT en la dirección: <A HREF='https://tramitesdigitales.sat.gob.mx/Sicofi.ValidacionCFD/'>https://tramitesdigitales.sat.gob.mx/Sicofi.ValidacionCFD/</A><BR><BR> {0}", vbCrLf)
        html.AppendFormat("Si desea validar la estructura del archivo xml, puede validarlo en este link: <A HREF='http://www.sat.gob.mx/sitio_internet/e_sat/comprobantes_fiscales/15_15565.html'>http://www.sat.gob.mx/sitio_internet/e_sat/comprobantes_fiscales/15_15565.html</A><BR><BR> {0}", vbCrLf)
        html.AppendFormat("Para visualizar e imprimir su comprobante fiscal digital, es necesario que abra la representación gráfica del documento que se encuentra en formato PDF y que también viene anexo a éste correo.<BR><HR width=""800"" noshade><BR> {0}", vbCrLf)
        html.AppendFormat("<P ALIGN=center> {0}", vbCrLf)
        html.AppendFormat("<A HREF='http://www.comprobantes.example'> {0}", vbCrLf)
        html.AppendFormat("<IMG SRC=""http://www.comprobantes.example/images/logoSmall.gif"" WIDTH=140 HEIGHT=60 ALT=""Facturación Electrónica en tu oficina"" ALIGN=middle BORDER=0></A> {0}", vbCrLf)
        html.AppendFormat("<A HREF='http://www.gs1mexico.org/site/'> {0}", vbCrLf)
        html.AppendFormat("<IMG SRC=""http://www.comprobantes.example/images/FE.jpg"" WIDTH=200 HEIGHT=100 ALT=""Solución Validada por GS1 México"" ALIGN=middle BORDER=0></A> {0}", vbCrLf)
        html.AppendFormat("</FONT> {0}", vbCrLf)
        html.AppendFormat("<B><P ALIGN=right><FONT FACE=""verdana"" color=#BDBDBD size=1><SUP>©</SUP> {1} Ejemplo Sistemas. Todos los derechos Reservados</B><BR><BR> {0}", vbCrLf, Now.Year)
        html.AppendFormat("</TD> {0}", vbCrLf)
        html.AppendFormat("</TABLE> {0}", vbCrLf)
        Return html.ToString()
    End Function

    ''' <summary>
    ''' Builds the default value for Body. It points validation at the verification page named above
    ''' and drops the XML structure link that the two older variants carry; like the 2012 version,
    ''' it is not trimmed.
    ''' </summary>
    Public Function GetDefaultEmailBody2022()
        'https://verificacfdi.facturaelectronica.sat.gob.mx/
        Dim html As New StringBuilder
        html.AppendFormat("<BR><B><P ALIGN=center><FONT FACE=""verdana"" width=""800"" color=##0080FF>EL ARCHIVO ANEXO ES UN COMPROBANTE FISCAL DIGITAL.</B><BR><BR> {0}", vbCrLf)
        html.AppendFormat("<BR><BR> {0}", vbCrLf)
        html.AppendFormat("<TABLE BORDER=0 WIDTH=800> {0}", vbCrLf)
        html.AppendFormat("<TD WIDTH=800 Align=center> {0}", vbCrLf)
        html.AppendFormat("<FONT FACE=""verdana"" SIZE=2 color=##0080FF><P ALIGN=center> {0}", vbCrLf)
        html.AppendFormat("Anexo a este mensaje le estamos enviando un comprobante fiscal digital.<BR><BR> {0}", vbCrLf)
        html.AppendFormat("Si desea consultar la validez del folio de éste comprobante fiscal digital podrá ingresar a la página del SAT en la dirección: <A HREF='https://verificacfdi.facturaelectronica.sat.gob.mx/'>https://verificacfdi.facturaelectronica.sat.gob.mx/</A><BR><BR> {0}", vbCrLf)
        html.AppendFormat("Para visualizar e imprimir su comprobante fiscal digital, es necesario que abra la representación gráfica del documento que se encuentra en formato PDF y que también viene anexo a éste correo.<BR><HR width=""800"" noshade><BR> {0}", vbCrLf)
        html.AppendFormat("<P ALIGN=center> {0}", vbCrLf)
        html.AppendFormat("<A HREF='http://www.comprobantes.example'> {0}", vbCrLf)
        html.AppendFormat("<IMG SRC=""http://www.comprobantes.example/images/logoSmall.gif"" WIDTH=140 HEIGHT=60 ALT=""Facturación Electrónica en tu oficina"" ALIGN=middle BORDER=0></A> {0}", vbCrLf)
        html.AppendFormat("<A HREF='http://www.gs1mexico.org/site/'> {0}", vbCrLf)
        html.AppendFormat("<IMG SRC=""http://www.comprobantes.example/images/FE.jpg"" WIDTH=200 HEIGHT=100 ALT=""Solución Validada por GS1 México"" ALIGN=middle BORDER=0></A> {0}", vbCrLf)
        html.AppendFormat("</FONT> {0}", vbCrLf)
        ' Same footer as the older variants. For the default Body, this runs at construction time,
        ' which fixes the year shown.
        html.AppendFormat("<B><P ALIGN=right><FONT FACE=""verdana"" color=#BDBDBD size=1><SUP>©</SUP> {1} Ejemplo Sistemas. Todos los derechos Reservados</B><BR><BR> {0}", vbCrLf, Now.Year)
        html.AppendFormat("</TD> {0}", vbCrLf)
        html.AppendFormat("</TABLE> {0}", vbCrLf)
        Return html.ToString()
    End Function

End Class

End Namespace
