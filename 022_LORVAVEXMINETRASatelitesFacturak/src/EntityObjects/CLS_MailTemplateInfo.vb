' Holds the settings of one outgoing e-mail template for a digital tax receipt: sender display
' name, recipient address, subject, HTML body, and flags for attachments and delivery routes. The
' constructor gives every field a default and builds the body through GetDefaultEmailBody, so a
' new instance is usable before any setter runs. FieldName supplies a string key for each
' property. FindBy compares two templates by OperationType alone, so any lookup built on it treats
' templates with the same operation type as the same template.
Imports System.Text

Namespace EntityObjects
Public Class CLS_MailTemplateInfo
    '*********************************************************************
    '* Declaracion de Propiedades
    '*********************************************************************
    Private m_ID As Integer
    ''' <summary>
    ''' This is the only field FindBy compares, so two templates with equal OperationType match even
    ''' if every other field differs.
    ''' </summary>
    Private m_OperationType As Integer
    Private m_DisplayName As String
    Private m_Email As String
    Private m_Subject As String
    ''' <summary>
    ''' Holds HTML markup by default, not plain text; assigning through Body replaces the generated
    ''' markup entirely.
    ''' </summary>
    Private m_body As String
    Private m_SendPdfFile As Boolean
    Private m_SendXmlFile As Boolean
    ''' <summary>
    ''' An Integer rather than a Boolean like the other Send fields; the constructor starts it at 0.
    ''' </summary>
    Private m_SendIdReport As Integer
    Private m_SendByWebService As Boolean
    Private m_SendByOutlook As Boolean

    '*********************************************************************
    '* Definicion de Propiedades
    '*********************************************************************
    Public Property Id() As Integer
        Get

            Return m_ID
        End Get
        Set(ByVal Value As Integer)

            m_ID = Value
        End Set
    End Property
    Public Property OperationType() As Integer
        Get

            Return m_OperationType
        End Get
        Set(ByVal Value As Integer)

            m_OperationType = Value
        End Set
    End Property
    Public Property DisplayName() As String
        Get

            Return m_DisplayName
        End Get
        Set(ByVal Value As String)

            m_DisplayName = Value
        End Set
    End Property
    ''' <summary>
    ''' The constructor sets this to an empty string rather than Nothing, so string operations on a
    ''' fresh instance do not hit a null reference.
    ''' </summary>
    Public Property Email() As String
        Get

            Return m_Email
        End Get
        Set(ByVal Value As String)

            m_Email = Value
        End Set
    End Property
    Public Property Subject() As String
        Get

            Return m_Subject
        End Get
        Set(ByVal Value As String)

            m_Subject = Value
        End Set
    End Property
    Public Property Body() As String
        Get

            Return m_body
        End Get
        Set(ByVal Value As String)

            m_body = Value
        End Set
    End Property
    Public Property SendPdfFile() As Boolean
        Get

            Return m_SendPdfFile
        End Get
        Set(ByVal Value As Boolean)

            m_SendPdfFile = Value
        End Set
    End Property
    Public Property SendXmlFile() As Boolean
        Get

            Return m_SendXmlFile
        End Get
        Set(ByVal Value As Boolean)

            m_SendXmlFile = Value
        End Set
    End Property
    Public Property SendIdReport() As Integer
        Get

            Return m_SendIdReport
        End Get
        Set(ByVal Value As Integer)

            m_SendIdReport = Value
        End Set
    End Property

    Public Property SendByWebService() As Boolean
        Get
            Return m_SendByWebService
        End Get
        Set(ByVal Value As Boolean)
            m_SendByWebService = Value
        End Set
    End Property
    Public Property SendByOutlook() As Boolean
        Get
            Return m_SendByOutlook
        End Get
        Set(ByVal Value As Boolean)
            m_SendByOutlook = Value
        End Set
    End Property

    ''' <summary>
    ''' The body is the only default computed at run time, and it is built again for each instance,
    ''' so the footer year follows the clock at construction. Both attachment flags start True and
    ''' both delivery flags start False.
    ''' </summary>
    Sub New()
        m_ID = 0
        m_OperationType = 0
        m_DisplayName = "Facturak"
        m_Email = ""
        m_Subject = "Factura Electronica"
        m_body = GetDefaultEmailBody()
        m_SendPdfFile = True
        m_SendXmlFile = True
        m_SendIdReport = 0
        m_SendByWebService = False
        m_SendByOutlook = False
    End Sub

    ''' <summary>
    ''' String keys for the properties. Every constant equals its property's name except Id, which
    ''' maps to "num_doc", so code that pairs these keys with properties must not assume the names
    ''' match.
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
    ''' Its signature fits Predicate(Of CLS_MailTemplateInfo), so AddressOf probe.FindBy can be
    ''' passed to List.Find. For example, a probe with OperationType 3 finds the first template
    ''' whose OperationType is 3. A Nothing argument raises NullReferenceException when its property
    ''' is read.
    ''' </summary>
    Public Function FindBy(ByVal TemplateInfo As CLS_MailTemplateInfo) As Boolean
        Return TemplateInfo.OperationType = Me.OperationType
    End Function

    ''' <summary>
    ''' With no As clause the return type is Object, and the String built here reaches m_body
    ''' through implicit conversion. Each AppendFormat fills {0} with ControlChars.NewLine (carriage
    ''' return plus line feed), so every HTML fragment ends with a space and a line break, one
    ''' fragment per line.
    ''' </summary>
    Public Function GetDefaultEmailBody()
        Dim mBodyText As New StringBuilder
        mBodyText.AppendFormat("<BR><B><P ALIGN=center><FONT FACE=""verdana"" width=""800"" color=##0080FF>EL ARCHIVO ANEXO ES UN COMPROBANTE FISCAL DIGITAL.</B><BR><BR> {0}", ControlChars.NewLine)
        mBodyText.AppendFormat("<BR><BR> {0}", ControlChars.NewLine)
        mBodyText.AppendFormat("<TABLE BORDER=0 WIDTH=800> {0}", ControlChars.NewLine)
        mBodyText.AppendFormat("<TD WIDTH=800 Align=center> {0}", ControlChars.NewLine)
        mBodyText.AppendFormat("<FONT FACE=""verdana"" SIZE=2 color=##0080FF><P ALIGN=center> {0}", ControlChars.NewLine)
        mBodyText.AppendFormat("Anexo a este mensaje le estamos enviando un comprobante fiscal digital.<BR><BR> {0}", ControlChars.NewLine)
        mBodyText.AppendFormat("Si desea consultar la validez del folio de éste comprobante fiscal digital podrá ingresar a la página del SAT en la dirección: <A HREF='https://tramitesdigitales.sat.gob.mx/Sicofi.ValidacionCFD/'>https://tramitesdigitales.sat.gob.mx/Sicofi.ValidacionCFD/</A><BR><BR> {0}", ControlChars.NewLine)
        mBodyText.AppendFormat("Si desea validar la estructura del archivo xml, puede validarlo en este link: <A HREF='http://www.sat.gob.mx/sitio_internet/e_sat/comprobantes_fiscales/15_15565.html'>http://www.sat.gob.mx/sitio_internet/e_sat/comprobantes_fiscales/15_15565.html</A><BR><BR> {0}", ControlChars.NewLine)
        mBodyText.AppendFormat("Para visualizar e imprimir su comprobante fiscal digital, es necesario que abra la representación gráfica del documento que se encuentra en formato PDF y que también viene anexo a éste correo.<BR><HR width=""800"" noshade><BR> {0}", ControlChars.NewLine)
        mBodyText.AppendFormat("<P ALIGN=center> {0}", ControlChars.NewLine)
        mBodyText.AppendFormat("<A HREF='http://www.cfdi-vendor.example'> {0}", ControlChars.NewLine)
        mBodyText.AppendFormat("<IMG SRC=""http://www.cfdi-vendor.example/images/logoSmall.gif"" WIDTH=140 HEIGHT=60 ALT=""Facturación Electrónica en tu oficina"" ALIGN=middle BORDER=0></A> {0}", ControlChars.NewLine)
        mBodyText.AppendFormat("<A HREF='http://www.gs1mexico.org/site/'> {0}", ControlChars.NewLine)
        mBodyText.AppendFormat("<IMG SRC=""http://www.cfdi-vendor.example/images/FE.jpg"" WIDTH=200 HEIGHT=100 ALT=""Solución Validada por GS1 México"" ALIGN=middle BORDER=0></A> {0}", ControlChars.NewLine)
        mBodyText.AppendFormat("</FONT> {0}", ControlChars.NewLine)
        mBodyText.AppendFormat("<B><P ALIGN=right><FONT FACE=""verdana"" color=#BDBDBD size=1><SUP>©</SUP> {1} RalleNia. Todos los derechos Reservados</B><BR><BR> {0}", ControlChars.NewLine, Now.Year)
        mBodyText.AppendFormat("</TD> {0}", ControlChars.NewLine)
        mBodyText.AppendFormat("</TABLE> {0}", ControlChars.NewLine)

        ' Trim removes the space and line break left after the last fragment, along with any
        ' leading whitespace. Without it the body would end in "</TABLE> " followed by CR LF.
        Return mBodyText.ToString.Trim
    End Function
    ''' <summary>
    ''' Appends the same fragments in the same order as GetDefaultEmailBody and also has an implicit
    ''' Object return type. Its output differs only at the very end.
    ''' </summary>
    Public Function GetDefaultEmailBody2012()
        Dim mBodyText As New StringBuilder
        mBodyText.AppendFormat("<BR><B><P ALIGN=center><FONT FACE=""verdana"" width=""800"" color=##0080FF>EL ARCHIVO ANEXO ES UN COMPROBANTE FISCAL DIGITAL.</B><BR><BR> {0}", ControlChars.NewLine)
        mBodyText.AppendFormat("<BR><BR> {0}", ControlChars.NewLine)
        mBodyText.AppendFormat("<TABLE BORDER=0 WIDTH=800> {0}", ControlChars.NewLine)
        mBodyText.AppendFormat("<TD WIDTH=800 Align=center> {0}", ControlChars.NewLine)
        mBodyText.AppendFormat("<FONT FACE=""verdana"" SIZE=2 color=##0080FF><P ALIGN=center> {0}", ControlChars.NewLine)
        mBodyText.AppendFormat("Anexo a este mensaje le estamos enviando un comprobante fiscal digital.<BR><BR> {0}", ControlChars.NewLine)
        mBodyText.AppendFormat("Si desea consultar la validez del folio de éste comprobante fiscal digital podrá ingresar a la página del SAT en la dirección: <A HREF='https://tramitesdigitales.sat.gob.mx/Sicofi.ValidacionCFD/'>https://tramitesdigitales.sat.gob.mx/Sicofi.ValidacionCFD/</A><BR><BR> {0}", ControlChars.NewLine)
        mBodyText.AppendFormat("Si desea validar la estructura del archivo xml, puede validarlo en este link: <A HREF='http://www.sat.gob.mx/sitio_internet/e_sat/comprobantes_fiscales/15_15565.html'>http://www.sat.gob.mx/sitio_internet/e_sat/comprobantes_fiscales/15_15565.html</A><BR><BR> {0}", ControlChars.NewLine)
        mBodyText.AppendFormat("Para visualizar e imprimir su comprobante fiscal digital, es necesario que abra la representación gráfica del documento que se encuentra en formato PDF y que también viene anexo a éste correo.<BR><HR width=""800"" noshade><BR> {0}", ControlChars.NewLine)
        mBodyText.AppendFormat("<P ALIGN=center> {0}", ControlChars.NewLine)
        mBodyText.AppendFormat("<A HREF='http://www.cfdi-vendor.example'> {0}", ControlChars.NewLine)
        mBodyText.AppendFormat("<IMG SRC=""http://www.cfdi-vendor.example/images/logoSmall.gif"" WIDTH=140 HEIGHT=60 ALT=""Facturación Electrónica en tu oficina"" ALIGN=middle BORDER=0></A> {0}", ControlChars.NewLine)
        mBodyText.AppendFormat("<A HREF='http://www.gs1mexico.org/site/'> {0}", ControlChars.NewLine)
        mBodyText.AppendFormat("<IMG SRC=""http://www.cfdi-vendor.example/images/FE.jpg"" WIDTH=200 HEIGHT=100 ALT=""Solución Validada por GS1 México"" ALIGN=middle BORDER=0></A> {0}", ControlChars.NewLine)
        mBodyText.AppendFormat("</FONT> {0}", ControlChars.NewLine)
        mBodyText.AppendFormat("<B><P ALIGN=right><FONT FACE=""verdana"" color=#BDBDBD size=1><SUP>©</SUP> {1} RalleNia. Todos los derechos Reservados</B><BR><BR> {0}", ControlChars.NewLine, Now.Year)
        mBodyText.AppendFormat("</TD> {0}", ControlChars.NewLine)
        mBodyText.AppendFormat("</TABLE> {0}", ControlChars.NewLine)
        ' Returns without Trim, so the text ends with "</TABLE> " and a line break. A string
        ' comparison against GetDefaultEmailBody's result will show them differing by those
        ' trailing characters.
        Return mBodyText.ToString()
    End Function
End Class
End Namespace
