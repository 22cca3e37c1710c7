' Stores and reads print rules through a print-rule DAO, and describes the eBook book in which the
' rules are kept. Save chooses between insert and update. The read methods pass the DAO's results
' straight through. GetPrintRulesBookStructure builds the book header and its field template in
' memory and hands both to CLS_BookStructure without touching the database. The DAO field is
' shared by all methods. Save and GetPrintRulesTable replace it with a new instance on every call,
' so a value assigned earlier through ConnectionString stays with the previous instance.
Imports LORVAVEX.Minetra.CoreFoundation.eBook
Imports LORVAVEX.Minetra.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.Minetra.CoreFoundation.eBook.EntityObjects
Imports System.Data.SqlClient

Public Class CLS_PrintRuleBAL

#Region " Atributos "
    ''' <summary>
    ''' Set by the constructor, so ConnectionString can read and write it as soon as the object
    ''' exists.
    ''' </summary>
    Private m_PrintRuleDAO As CLS_PrintRuleDAO

    ''' <summary>
    ''' Used as the book Name and, through info.Name, as the template Description, so both always
    ''' carry the same text.
    ''' </summary>
    Public Const BookName As String = "eFact_PrintRules"

    ''' <summary>
    ''' Has no storage of its own; it reads and writes the current DAO instance's value.
    ''' </summary>
    Public Property ConnectionString() As String
        Get
            Return m_PrintRuleDAO.ConnectionString
        End Get
        Set(ByVal value As String)
            m_PrintRuleDAO.ConnectionString = value
        End Set
    End Property

#End Region

#Region " Constructor "


    Public Sub New()
        m_PrintRuleDAO = New CLS_PrintRuleDAO()

    End Sub

#End Region

#Region " Operaciones con la clase "

    ''' <summary>
    ''' Returns whatever Insert or Update returns. For example, a rule with Id 7 goes to Update,
    ''' while a rule with Id 0 goes to Insert.
    ''' </summary>
    Public Function Save(ByVal RuleInfo As CLS_RuleInfo) As Integer
        Try
            m_PrintRuleDAO = New CLS_PrintRuleDAO
            Dim NRES As Integer
            If Not ExistsPrintRule(RuleInfo) Then
                NRES = m_PrintRuleDAO.Insert(RuleInfo)
            Else
                NRES = m_PrintRuleDAO.Update(RuleInfo)
            End If
            Return NRES
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function GetPrintRulesTable() As DataTable
        Try
            m_PrintRuleDAO = New CLS_PrintRuleDAO
            Return m_PrintRuleDAO.GetPrintRuleTable
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Existence is judged only from the Id already in memory, with no database lookup. Any
    ''' non-zero Id, including a negative one, counts as existing.
    ''' </summary>
    Private Function ExistsPrintRule(ByVal RuleInfo As CLS_RuleInfo) As Boolean
        Try

            Return RuleInfo.Id <> 0
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function GetPrintRuleList() As List(Of CLS_RuleInfo)
        Try
            ' Unlike Save, this keeps an existing DAO instance, so a connection string set
            ' beforehand still applies.
            If m_PrintRuleDAO Is Nothing Then
                m_PrintRuleDAO = New CLS_PrintRuleDAO
            End If
            Return m_PrintRuleDAO.GetPrintRuleList()
        Catch ex As Exception
            ' The rethrown exception carries only the prefixed message text; the original
            ' exception is not attached as an inner exception.
            Dim msgerr As String = String.Format("CLS_PrintRuleBAL.GetPrintRuleList: {0}", ex.Message)
            Console.WriteLine(msgerr)
            Throw New Exception(msgerr)
        End Try
    End Function

    ''' <summary>
    ''' Has no Try block, so DAO exceptions reach the caller unchanged.
    ''' </summary>
    Public Function GetPrintRule(ByVal Id As Integer) As CLS_RuleInfo
        If m_PrintRuleDAO Is Nothing Then
            m_PrintRuleDAO = New CLS_PrintRuleDAO
        End If
        Return m_PrintRuleDAO.GetPrintRule(Id)
    End Function

    ''' <summary>
    ''' The _AssemblyName argument goes only to CLS_BookStructure; ModuleName below is taken from
    ''' My.Resources.AssemblyName instead.
    ''' </summary>
    Public Function GetPrintRulesBookStructure(ByVal _AssemblyName As String) As CLS_BookStructure
        Const BookDescription = "Book para almacenar las reglas de impresion."
        Try
            Dim _Fields As CLS_Template_Field_Collection
            Dim _Field As CLS_Template_Fields
            Dim info As New CLS_BookInfo
            ' The actual and initial folios both start at 1. LastUser is read from the global
            ' current user's login when this method runs.
            With info
                .ActualFolio = 1
                .InitialFolio = 1
                .LastUser = PROCNASA.GLOBAL.gUsuario.Login
                .Name = BookName
                .Description = "Reglas de Impresión"
                .Status = CLS_BookInfo.eStatus.Open
                .IsForModule = True
                .ModuleName = My.Resources.AssemblyName
            End With

            ' Builds eight fields. The six in section "E" are stacked 20 units apart from Coord_Y
            ' 20 to 120, with TabIndex values 5, 10, 15, 20, 24 and 28. The two in section "D"
            ' both sit at coordinates 0,0.
            _Fields = New CLS_Template_Field_Collection
            _Field = New CLS_Template_Fields
            With _Field
                .Coord_X = 0
                .Coord_Y = 20

                .Description = "Nombre [Regla]:"
                .Documentation = "Descripcion de la Regla"

                .FieldName = "RuleName"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 500
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 5
                .Width = 500
            End With
            _Fields.Add(_Field)
            ' Each field needs a fresh instance; reusing _Field would add the same object to the
            ' collection more than once.
            _Field = New CLS_Template_Fields
            With _Field
                .Coord_X = 0
                .Coord_Y = 40
                .Description = "Plantilla [ID]"
                .Documentation = "ID de la plantilla de impresion"

                .FieldName = "TemplateId"
                .FieldType = "NUMERO"
                .isMandatory = True
                .Length = 30
                .Letter = "A"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 10
                .Width = 112
            End With
            _Fields.Add(_Field)

            _Field = New CLS_Template_Fields
            With _Field
                .Coord_X = 0
                .Coord_Y = 60

                .Description = "Impresora"
                .Documentation = "Nombre de la impresora"

                .FieldName = "PrinterName"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 500
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 15
                .Width = 500
            End With
            _Fields.Add(_Field)

            _Field = New CLS_Template_Fields
            With _Field
                .Coord_X = 0
                .Coord_Y = 80

                .Description = "Copias [#]"
                .Documentation = "Numero de copias en la impresion"

                .FieldName = "Copies"
                ' Copies, OrderRule and Prioridad are all numeric, optional and default to 1. They
                ' carry the Letter values B, C and E respectively.
                .FieldType = "NUMERO"
                .isMandatory = False
                .DefaultValue = 1
                .Length = 30
                .Letter = "B"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 20
                .Width = 112
            End With
            _Fields.Add(_Field)

            _Field = New CLS_Template_Fields
            With _Field
                .Coord_X = 0
                .Coord_Y = 100

                .Description = "No. Orden"
                .Documentation = "Orden en que se aplica la regla de impresion"

                .FieldName = "OrderRule"
                .FieldType = "NUMERO"
                .isMandatory = False
                .DefaultValue = 1
                .Length = 30
                .Letter = "C"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 24
                .Width = 112
            End With
            _Fields.Add(_Field)

            _Field = New CLS_Template_Fields
            With _Field
                .Coord_X = 0
                .Coord_Y = 120

                .Description = "Prioridad"
                .Documentation = "Prioridad que se aplica la regla de impresion"

                .FieldName = "Prioridad"
                .FieldType = "NUMERO"
                .isMandatory = False
                .DefaultValue = 1
                .Length = 30
                .Letter = "E"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 28
                .Width = 112
            End With
            _Fields.Add(_Field)

            _Field = New CLS_Template_Fields
            With _Field
                .Coord_X = 0
                .Coord_Y = 0

                ' Together with FieldValue, this holds a field name and the value that field must
                ' have, per their Documentation text. Both fields are optional and share TabIndex
                ' 25.
                .Description = "Campo Filtro"
                .Documentation = "Nombre del campo que se utilizará en la condición para que la regla de impresión sea aplicada."

                .FieldName = "FieldName"
                .FieldType = "TEXTO"
                .isMandatory = False
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "D"
                .TabIndex = 25
                .Width = 300
            End With
            _Fields.Add(_Field)

            _Field = New CLS_Template_Fields
            With _Field
                .Coord_X = 0
                .Coord_Y = 0

                .Description = "Campo Valor"
                .Documentation = "Valor del campo que debe tener para que la regla de impresión sea aplicada."

                .FieldName = "FieldValue"
                .FieldType = "TEXTO"
                .isMandatory = False
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "D"
                .TabIndex = 25
                .Width = 300
            End With
            _Fields.Add(_Field)

            ' The template's Description repeats the book name instead of BookDescription.
            ' BookDescription is passed separately to the structure's constructor.
            Dim _Template As New CLS_Template
            With _Template
                .Description = info.Name
                .Fields = _Fields
            End With

            Return New CLS_BookStructure(_AssemblyName, info, BookDescription, _Template)
        Catch ex As Exception
            ' The prefix here differs from the class name used in GetPrintRuleList's message.
            Dim msgerr = String.Format("eFact.GetPrintRulesBookStructure(): {0}", ex.Message)
            Console.WriteLine(msgerr)
            Throw New Exception(msgerr)
        End Try
    End Function

#End Region

End Class
