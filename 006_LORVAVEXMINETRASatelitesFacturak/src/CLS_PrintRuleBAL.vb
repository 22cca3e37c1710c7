' Manages print rules: it saves, lists and loads them through the CLS_PrintRuleDAO held in
' m_PrintRuleDAO. It also describes the eFact_PrintRules book whose template stores the rules.
' Save chooses between insert and update from the rule's Id alone. The list and single-rule
' getters create the DAO only when none exists, while Save and GetPrintRulesTable assign a new DAO
' on every call. GetPrintRulesBookStructure does not touch the DAO and only builds an in-memory
' definition of the book, its header fields and its detail fields.
Imports LORVAVEX.MINETRA.CoreFoundation.Constantes
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports DevExpress.XtraEditors.Controls
Imports LORVAVEX.MINETRA.CoreFoundation

Public Class CLS_PrintRuleBAL
    ''' <summary>
    ''' The data access object used by every data method. The constructor creates it, Save and
    ''' GetPrintRulesTable reassign it, the getters create it lazily, and ConnectionString reads and
    ''' writes through it.
    ''' </summary>
    Private m_PrintRuleDAO As CLS_PrintRuleDAO
    ''' <summary>
    ''' The book is created under this name, and GetPrintRulesBookStructure also uses it as the
    ''' description of the book's single template.
    ''' </summary>
    Public Const BookName As String = "eFact_PrintRules"

    Public Sub New()
        m_PrintRuleDAO = New CLS_PrintRuleDAO
    End Sub

    ''' <summary>
    ''' Reads and writes the value on whichever DAO instance is current at the time of the call: the
    ''' one last assigned by the constructor, Save, GetPrintRulesTable or a lazy getter.
    ''' </summary>
    Public Property ConnectionString() As String
        Get
            Return m_PrintRuleDAO.ConnectionString
        End Get
        Set(ByVal value As String)
            m_PrintRuleDAO.ConnectionString = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the DAO's Insert or Update result unchanged, and only ExistsPrintRule decides which
    ''' one runs. For example, a rule with Id 0 is inserted and a rule with Id 7 is updated.
    ''' </summary>
    Public Function Save(ByVal RuleInfo As CLS_RuleInfo) As Integer
        Try
            m_PrintRuleDAO = New CLS_PrintRuleDAO()
            Dim nRes As Integer
            If Not ExistsPrintRule(RuleInfo) Then
                nRes = m_PrintRuleDAO.Insert(RuleInfo)
            Else
                nRes = m_PrintRuleDAO.Update(RuleInfo)
            End If
            Return nRes
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function GetPrintRulesTable() As DataTable
        Try
            m_PrintRuleDAO = New CLS_PrintRuleDAO()
            Return m_PrintRuleDAO.GetPrintRuleTable()
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Treats any non-zero Id as a rule that is already stored, without querying the database.
    ''' Callers must therefore leave Id at 0 for a new rule and keep the stored Id when editing one.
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
            ' Creates the DAO only when none exists, so an instance already assigned by the
            ' constructor or by Save keeps being used.
            If m_PrintRuleDAO Is Nothing Then
                m_PrintRuleDAO = New CLS_PrintRuleDAO
            End If
            Return m_PrintRuleDAO.GetPrintRuleList()
        Catch ex As System.Exception
            ' On failure, the class and method name are prepended to the message, the text is
            ' written to the console, and a new exception with that text is raised.
            Dim msg As String = String.Format("CLS_PrintRuleBAL.GetPrintRuleList: {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New System.Exception(msg)
        End Try
    End Function
    ''' <summary>
    ''' Uses the same lazy DAO creation as GetPrintRuleList, but exceptions from the DAO propagate
    ''' without being wrapped or logged.
    ''' </summary>
    Public Function GetPrintRule(ByVal Id As Integer) As CLS_RuleInfo
        If m_PrintRuleDAO Is Nothing Then
            m_PrintRuleDAO = New CLS_PrintRuleDAO
        End If
        Return m_PrintRuleDAO.GetPrintRule(Id)
    End Function

    ''' <summary>
    ''' Obtiene la definición de estructura del book eFact_PrintRules.
    ''' </summary>
    ''' <param name="_AssemblyName">Nombre del assembly desde dónde se desea obtener el book structure.</param>
    ''' <returns>CLS_BookStructure</returns>
    Public Function GetPrintRulesBookStructure(ByVal _AssemblyName As String) As eBook.BusinessLayer.CLS_BookStructure
        Try
            'Se crea la estructura de un documento default------------------
            Dim m_Coll_Campos As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
            Dim m_Campo As eBook.BusinessLayer.CLS_Template_Fields
            Dim m_bknDefaultInfo As eBook.EntityObjects.CLS_BookInfo

            Dim BookDescrip As String = "Book para almacenar las reglas de impresion."

            'Se definen los datos generales del Book-----------------------------
            m_bknDefaultInfo = New eBook.EntityObjects.CLS_BookInfo()
            ' Both folio counters start at 1. The book is flagged as belonging to a module, and
            ' the module name comes from the project's resources, not from _AssemblyName.
            m_bknDefaultInfo.ActualFolio = 1
            m_bknDefaultInfo.InitialFolio = 1
            ' Reads the login of the global current user, so that user must be set before this
            ' method is called.
            m_bknDefaultInfo.LastUser = PROCNASA.GLOBAL.gUsuario.Login
            m_bknDefaultInfo.Name = BookName
            m_bknDefaultInfo.Description = "Reglas de Impresión"
            m_bknDefaultInfo.Status = eBOOK.EntityObjects.CLS_BookInfo.eStatus.Activo
            m_bknDefaultInfo.IsForModule = True
            m_bknDefaultInfo.ModuleName = My.Resources.AssemblyName

            '****SECCION PARA EL ENCABEZADO****

            'Definición de campos para la sección de Encabezado----------------------------
            m_Coll_Campos = New CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection()
            ' Header fields (section 'E') are placed at Coord_Y 20, 40, 60, 80, 100 and 120. Their
            ' TabIndex values are 5, 10, 15, 20, 24 and 28, rising in the same order as their
            ' positions.
            m_Campo = New eBook.BusinessLayer.CLS_Template_Fields
            m_Campo.Coord_X = 0
            m_Campo.Coord_Y = 20
            m_Campo.Description = "Nombre [Regla]:"
            m_Campo.Documentation = "Descripcion de la Regla"
            m_Campo.FieldName = "RuleName"
            m_Campo.FieldType = "TEXTO"
            m_Campo.isMandatory = True
            m_Campo.Length = 500
            m_Campo.Letter = ""
            m_Campo.Read_Only = False
            m_Campo.SectionType = "E"c
            m_Campo.TabIndex = 5
            m_Campo.Width = 500
            m_Coll_Campos.Add(m_Campo)
            m_Campo = New eBook.BusinessLayer.CLS_Template_Fields
            m_Campo.Coord_X = 0
            m_Campo.Coord_Y = 40
            m_Campo.Description = "Plantilla [ID]"
            m_Campo.Documentation = "ID de la plantilla de impresion"
            m_Campo.FieldName = "TemplateId"
            m_Campo.FieldType = "NUMERO"
            m_Campo.isMandatory = True
            m_Campo.Length = 30
            ' Numeric header fields get the letters A, B, C and E in that order, and text fields
            ' get an empty letter.
            m_Campo.Letter = "A"
            m_Campo.Read_Only = False
            m_Campo.SectionType = "E"c
            m_Campo.TabIndex = 10
            m_Campo.Width = 112
            m_Coll_Campos.Add(m_Campo)
            m_Campo = New eBook.BusinessLayer.CLS_Template_Fields
            m_Campo.Coord_X = 0
            m_Campo.Coord_Y = 60
            m_Campo.Description = "Impresora"
            m_Campo.Documentation = "Nombre de la impresora"
            m_Campo.FieldName = "PrinterName"
            m_Campo.FieldType = "TEXTO"
            m_Campo.isMandatory = True
            m_Campo.Length = 500
            m_Campo.Letter = ""
            m_Campo.Read_Only = False
            m_Campo.SectionType = "E"c
            m_Campo.TabIndex = 15
            m_Campo.Width = 500
            m_Coll_Campos.Add(m_Campo)
            m_Campo = New eBook.BusinessLayer.CLS_Template_Fields
            m_Campo.Coord_X = 0
            m_Campo.Coord_Y = 80
            m_Campo.Description = "Copias [#]"
            m_Campo.Documentation = "Numero de copias en la impresion"
            m_Campo.FieldName = "Copies"
            m_Campo.FieldType = "NUMERO"
            m_Campo.isMandatory = False
            ' Copies, OrderRule and Prioridad are the only optional header fields, and each has
            ' the default value "1", produced by CStr(1).
            m_Campo.DefaultValue = CStr(1)
            m_Campo.Length = 30
            m_Campo.Letter = "B"
            m_Campo.Read_Only = False
            m_Campo.SectionType = "E"c
            m_Campo.TabIndex = 20
            m_Campo.Width = 112
            m_Coll_Campos.Add(m_Campo)

            m_Campo = New eBook.BusinessLayer.CLS_Template_Fields
            m_Campo.Coord_X = 0
            m_Campo.Coord_Y = 100
            m_Campo.Description = "No. Orden"
            m_Campo.Documentation = "Orden en que se aplica la regla de impresion"
            m_Campo.FieldName = "OrderRule"
            m_Campo.FieldType = "NUMERO"
            m_Campo.isMandatory = False
            m_Campo.DefaultValue = CStr(1)
            m_Campo.Length = 30
            m_Campo.Letter = "C"
            m_Campo.Read_Only = False
            m_Campo.SectionType = "E"c
            m_Campo.TabIndex = 24
            m_Campo.Width = 112
            m_Coll_Campos.Add(m_Campo)

            m_Campo = New eBook.BusinessLayer.CLS_Template_Fields
            m_Campo.Coord_X = 0
            m_Campo.Coord_Y = 120
            m_Campo.Description = "Prioridad"
            m_Campo.Documentation = "Prioridad que se aplica la regla de impresion"
            m_Campo.FieldName = "Prioridad"
            m_Campo.FieldType = "NUMERO"
            m_Campo.isMandatory = False
            m_Campo.DefaultValue = CStr(1)
            m_Campo.Length = 30
            m_Campo.Letter = "E"
            m_Campo.Read_Only = False
            m_Campo.SectionType = "E"c
            m_Campo.TabIndex = 28
            m_Campo.Width = 112
            m_Coll_Campos.Add(m_Campo)

            '****SECCION PARA EL DETALLE****
            'Definición de campos para la sección de Detalle------------------------
            m_Campo = New eBook.BusinessLayer.CLS_Template_Fields
            ' Detail fields (section 'D') define the filter condition: FieldName names the field
            ' to test and FieldValue the value it must hold. Both sit at Coord_Y 0 and share
            ' TabIndex 25.
            m_Campo.Coord_X = 0
            m_Campo.Coord_Y = 0
            m_Campo.Description = "Campo Filtro"
            m_Campo.Documentation = "Nombre del campo que se utilizará en la condición para que la regla de impresión sea aplicada."
            m_Campo.FieldName = "FieldName"
            m_Campo.FieldType = "TEXTO"
            m_Campo.isMandatory = False
            m_Campo.Length = 50
            m_Campo.Letter = ""
            m_Campo.Read_Only = False
            m_Campo.SectionType = "D"c
            m_Campo.TabIndex = 25
            m_Campo.Width = 300
            m_Coll_Campos.Add(m_Campo)

            m_Campo = New eBook.BusinessLayer.CLS_Template_Fields
            m_Campo.Coord_X = 0
            m_Campo.Coord_Y = 0
            m_Campo.Description = "Campo Valor"
            m_Campo.Documentation = "Valor del campo que debe tener para que la regla de impresión sea aplicada."
            m_Campo.FieldName = "FieldValue"
            m_Campo.FieldType = "TEXTO"
            m_Campo.isMandatory = False
            m_Campo.Length = 50
            m_Campo.Letter = ""
            m_Campo.Read_Only = False
            m_Campo.SectionType = "D"c
            m_Campo.TabIndex = 25
            m_Campo.Width = 300
            m_Coll_Campos.Add(m_Campo)

            'Creando el template en la definición del book-------------------------
            Dim m_templateInfo As New eBook.BusinessLayer.CLS_Template()
            ' The template is described with the book's own name, so template and book both carry
            ' eFact_PrintRules.
            m_templateInfo.Description = m_bknDefaultInfo.Name
            m_templateInfo.Fields = m_Coll_Campos

            ' _AssemblyName reaches only the CLS_BookStructure constructor, together with the book
            ' info, the fixed description and the template.
            Return New eBook.BusinessLayer.CLS_BookStructure(_AssemblyName, m_bknDefaultInfo, BookDescrip, m_templateInfo)
        Catch ex As Exception
            ' Any error while building the structure is given a method-name prefix, written to the
            ' console and raised again as a new exception.
            Dim msg As String = String.Format("eFact.GetPrintRulesBookStructure(): {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New System.Exception(msg)
        End Try
    End Function

End Class
