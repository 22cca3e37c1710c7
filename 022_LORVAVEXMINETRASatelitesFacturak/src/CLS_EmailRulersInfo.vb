' Describes an email rule: a name, a description, an operation type, the id of a mail template,
' and a list of field name/value pairs. The System.ComponentModel attributes control how a
' property grid shows the rule. OperationType and IdEmailTemplate are hidden, and the template
' appears instead through EmailTemplateName, which turns the id into a display name by loading the
' templates through CLS_MailTemplateDAO. The nested DataBaseFieldname and
' RulerFieldNames.Fieldnames classes hold column-name constants.
Imports System.ComponentModel
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Public Class CLS_EmailRulersInfo
#Region "Declaraciones"
    Private m_OperationType As Integer
    ''' <summary>
    ''' Starts as an empty list, so a new rule can take pairs without a null check; the setter can
    ''' still replace it with Nothing.
    ''' </summary>
    Private m_RulerFieldName As List(Of RulerFieldNames) = New List(Of RulerFieldNames)()
    Private m_Id As Integer
    Private m_IdEmailTemplate As Integer
    Private ReadOnly m_EmailTemplateName As String
    Private m_Name As String
    Private m_Description As String

#End Region
#Region "Propeidades"
    <DisplayName("Tipo de operacion")>
    <Browsable(False)>
    Property OperationType() As Integer
        Get
            Return m_OperationType
        End Get
        Set(value As Integer)
            m_OperationType = value
        End Set
    End Property
    <DisplayName("Capos para filtrar")>
    Property RulerFieldName() As List(Of RulerFieldNames)
        Get
            Return m_RulerFieldName
        End Get
        Set(value As List(Of RulerFieldNames))
            m_RulerFieldName = value
        End Set
    End Property
    Property Id() As Integer
        Get
            Return m_Id
        End Get
        Set(value As Integer)
            m_Id = value
        End Set
    End Property
    <DisplayName("Plantilla de correo")>
    <Browsable(False)>
    Property IdEmailTemplate() As Integer
        Get
            Return m_IdEmailTemplate
        End Get
        Set(value As Integer)
            m_IdEmailTemplate = value
        End Set
    End Property
    <DisplayName("Plantilla de correo")>
    ReadOnly Property EmailTemplateName() As String
        Get
            ' Only a positive id triggers a lookup; with 0, the Integer default, or a negative id,
            ' the property returns "" without touching the DAO.
            If m_IdEmailTemplate > 0 Then
                Dim mailTempleteDao As New CLS_MailTemplateDAO
                ' Each read builds a new DAO and fetches the whole template list; nothing is
                ' cached, so every grid refresh repeats the fetch.
                Dim mailTempletes = mailTempleteDao.GetMailTemplates
                If mailTempletes IsNot Nothing AndAlso mailTempletes.Count > 0 Then
                    ' List.Find calls FindTemlateName on each template and returns the first whose
                    ' Id equals m_IdEmailTemplate. If two templates share an id, the first one's
                    ' DisplayName wins.
                    Dim mailTemplete = mailTempletes.Find(AddressOf FindTemlateName)
                    If mailTemplete IsNot Nothing Then
                        Return mailTemplete.DisplayName
                    End If
                End If
            End If
            ' Reached when the id is not positive, when the fetched list is Nothing or empty, or
            ' when no template matches the id.
            Return ""

        End Get
    End Property
    ''' <summary>
    ''' Acts as the Find predicate and compares against this instance's m_IdEmailTemplate, so its
    ''' result depends on the rule it is called on.
    ''' </summary>
    Private Function FindTemlateName(ByVal i As CLS_MailTemplateInfo) As Boolean
        If i.Id = m_IdEmailTemplate Then
            Return True
        Else
            Return False
        End If
    End Function
    <DisplayName("Nombre")>
    Property Name() As String
        Get
            Return m_Name
        End Get
        Set(value As String)
            m_Name = value
        End Set
    End Property
    <DisplayName("Descripcion")>
    Property Description() As String
        Get
            Return m_Description
        End Get
        Set(value As String)
            m_Description = value
        End Set
    End Property

#End Region
#Region "database fieldname"
    Public Class DataBaseFieldname
        ''' <summary>
        ''' The Id property maps to the column "Num_Doc", not to a column named "Id".
        ''' </summary>
        Public Const Id = "Num_Doc"
        Public Const IdEmailTemplate = "IdEmailTemplate"
        Public Const Name = "Name"
        Public Const Description = "Description"
        Public Const OperationType = "OperationType"
    End Class
    ''' <summary>
    ''' One filter condition: a field name and the value it is compared with, both plain strings
    ''' with no checks.
    ''' </summary>
    Public Class RulerFieldNames

        Private m_FieldName As String
        Private m_FieldValue As String
        <DisplayName("Nombre del campo")>
        Public Property FieldName() As String
            Get
                Return m_FieldName
            End Get
            Set(value As String)
                m_FieldName = value
            End Set
        End Property
        <DisplayName("Valor del campo")>
        Public Property FieldValue() As String
            Get
                Return m_FieldValue
            End Get
            Set(value As String)
                m_FieldValue = value
            End Set
        End Property
        ''' <summary>
        ''' These constants match the property names FieldName and FieldValue.
        ''' </summary>
        Public Class Fieldnames
            Public Const FieldName = "FieldName"
            Public Const FieldValue = "FieldValue"
        End Class
    End Class
#End Region
End Class
