' Business logic for the eFact_ConfigPAC book, which holds PAC connection credentials and emitter
' data. Lookups and saves go through CLS_ConfiguracionPacDAO, and a fresh DAO is created on each
' call. GetBookStructure describes the book for the eBook framework by combining book metadata
' with the field template from GetFieldCollectionStructure and the Version constant. DefaultValue
' is a maintenance pass that blanks the credentials on rows that have no Code.
Imports Lorvavex.MINETRA.Satelites.Facturak.DataLayer
Namespace BusinessLayer
    Public Class CLS_ConfiguracionPacBAL
        'Const Atributos
        Public Const BookName As String = "eFact_ConfigPAC"
        ''' <summary>
        ''' Every method that uses this field assigns it a new DAO first, so no state carries over
        ''' between calls.
        ''' </summary>
        Private m_ConfigurationPacDAO As CLS_ConfiguracionPacDAO

#Region "Seccion de manejo de Versiones del Producto de Book"
        ''' <summary>
        ''' Supplied to the template as its Version in GetBookStructure.
        ''' </summary>
        Public Const Version As String = "1.0.0.1"
#End Region

        Public Function GetConfiguracionPAC() As EntityObjects.CLS_ConfiguracionPacInfo
            m_ConfigurationPacDAO = New CLS_ConfiguracionPacDAO
            Return m_ConfigurationPacDAO.GetConfiguracionPAC()
        End Function

        ''' <summary>
        ''' Looks up the configuration by PAC code through the DAO.
        ''' </summary>
        Public Function GetConfiguracionPAC(pac_code As String) As EntityObjects.CLS_ConfiguracionPacInfo
            m_ConfigurationPacDAO = New CLS_ConfiguracionPacDAO
            Return m_ConfigurationPacDAO.GetConfiguracionPAC(pac_code)
        End Function

        ''' <summary>
        ''' Maps the PSECFDI enum value to a PAC code with CLS_GeneralConfigBAL.GetPacCode and
        ''' reuses the code-based overload, so both lookups read the same record for the same code.
        ''' </summary>
        Public Function GetConfiguracionPAC(ByVal psecfdi As CoreFoundation.eBOOK.EntityObjects.Facturak.CLS_GeneralConfigInfo.ePSECFDI) As EntityObjects.CLS_ConfiguracionPacInfo
            Return GetConfiguracionPAC(CLS_GeneralConfigBAL.GetPacCode(psecfdi))
        End Function

        ''' <summary>
        ''' Builds the book definition: folios start at 1, the last user is the current login and
        ''' the book is active. The template is named after the book and takes its fields from
        ''' GetFieldCollectionStructure. Errors are written to the console and rethrown as a new
        ''' Exception that carries only the prefixed message.
        ''' </summary>
        Public Shared Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure

            Try

                Dim Description As String = "Book para almacenar la configuración y credenciales del PAC"
                Dim BookInfo As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo
                With BookInfo
                    .ActualFolio = 1
                    .InitialFolio = 1
                    .LastUser = PROCNASA.GLOBAL.gUsuario.Login
                    .Name = CLS_ConfiguracionPacBAL.BookName
                    .Description = "Configuración PAC"
                    .Status = CoreFoundation.eBook.EntityObjects.CLS_BookInfo.eStatus.Active
                End With
                Dim TemplateInfo As New CoreFoundation.eBook.BusinessLayer.CLS_Template
                With TemplateInfo
                    .Description = CLS_ConfiguracionPacBAL.BookName
                    .Fields = CLS_ConfiguracionPacBAL.GetFieldCollectionStructure
                    .Version = CLS_ConfiguracionPacBAL.Version
                End With
                Return New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, BookInfo, Description, TemplateInfo)

            Catch ex As Exception
                Dim Msg As String = String.Format("CLS_ConfiguracionPacBAL.GetBookStructure: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try

        End Function

        ''' <summary>
        ''' Defines seven fields in one column at X 5. Y rises by 20 from 25 to 165 and TabIndex
        ''' rises by 5 from 5 to 40, so a field added at the end would go at Y 185 and TabIndex 45.
        ''' All fields use section E. UsuarioPAC, PasswordPAC and Code are mandatory.
        ''' </summary>
        Public Shared Function GetFieldCollectionStructure() As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection

            Try

                Dim Fields As New CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection()
                Dim FieldInfo As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                FieldInfo = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With FieldInfo
                    .Coord_X = 5
                    .Coord_Y = 25
                    .Description = "Usuario [PAC]"
                    .Documentation = "Establece el Usuario para conexion con PAC."
                    .FieldName = "UsuarioPAC"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    .Length = 100
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 5
                    ' UsuarioPAC through IsRegistered are hidden; UltimaConsulta is shown, and
                    ' Code leaves Hide unset.
                    .Hide = True
                End With
                Fields.Add(FieldInfo)

                FieldInfo = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With FieldInfo
                    .Coord_X = 5
                    .Coord_Y = 45
                    .DefaultValue = ""
                    .Description = "Contraseña [PAC]"
                    .Documentation = "Establece la contraseña para la conexion con PAC."
                    .FieldName = "PasswordPAC"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    .Length = 100
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 10
                    .Hide = True
                End With
                Fields.Add(FieldInfo)


                FieldInfo = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With FieldInfo
                    .Coord_X = 5
                    .Coord_Y = 65
                    .DefaultValue = ""
                    .Description = "Emisor RFC [PAC]"
                    .Documentation = "Indica el RFC del emisor ante el PAC."
                    .FieldName = "EmisorRfc"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    .Length = 50
                    .Hide = True
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 15
                End With
                Fields.Add(FieldInfo)


                FieldInfo = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With FieldInfo
                    .Coord_X = 5
                    .Coord_Y = 85
                    .DefaultValue = ""
                    .Description = "Emisor Nombre [PAC]"
                    .Documentation = "Indica el Nombre del emisor ante el PAC."
                    .FieldName = "EmisorNombre"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    .Length = 250
                    .Hide = True
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 20
                    .Width = 300
                End With
                Fields.Add(FieldInfo)


                FieldInfo = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With FieldInfo
                    .Coord_X = 5
                    .Coord_Y = 105
                    .DefaultValue = ""
                    .Description = "Emisor Email [PAC]"
                    .Documentation = "Indica el Email del emisor ante el PAC."
                    .FieldName = "EmisorEmail"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    .Length = 250
                    .Hide = True
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 25
                    .Width = 300
                End With
                Fields.Add(FieldInfo)

                FieldInfo = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With FieldInfo
                    .Coord_X = 5
                    .Coord_Y = 125
                    .DefaultValue = ""
                    .Description = "IsRegistered [PAC]"
                    .Documentation = "Indica si el Emisor esta registrado ante el PAC."
                    .FieldName = "IsRegistered"
                    .FieldType = "NUMERO"
                    .isMandatory = False
                    .Hide = True
                    ' This later assignment overrides the empty DefaultValue set above, so
                    ' IsRegistered defaults to 0.
                    .DefaultValue = 0
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 30

                End With
                Fields.Add(FieldInfo)

                FieldInfo = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With FieldInfo
                    .Coord_X = 5
                    .Coord_Y = 145
                    .DefaultValue = ""
                    .Description = "LastConsultPen"
                    .Documentation = "Almacena la última consulta de Cancelaciones Pendientes Cancelanet."
                    .FieldName = "UltimaConsulta"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    .Length = 30
                    .Hide = False
                    ' Overrides the empty DefaultValue set above, leaving UltimaConsulta with no
                    ' default.
                    .DefaultValue = Nothing
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 35
                    .Width = 300
                End With
                Fields.Add(FieldInfo)

                FieldInfo = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
                With FieldInfo
                    .Coord_X = 5
                    .Coord_Y = 165
                    .DefaultValue = ""
                    .Description = "Clave"
                    .Documentation = "Clave única para identificar al PAC"
                    .FieldName = "Code"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    ' Code is the only field marked unique; DefaultValue selects the rows where it
                    ' is empty.
                    .Unique = True
                    .Length = 50
                    .SectionType = "E"
                    .TabIndex = 40
                End With
                Fields.Add(FieldInfo)

                Return Fields
            Catch ex As Exception
                Dim Msg As String = String.Format("CLS_ConfiguracionPacBAL.GetFieldCollection: {0}", ex.Message)
                Console.WriteLine(Msg)
                Throw New Exception(Msg)
            End Try
        End Function

        ''' <summary>
        ''' Delegates to a local DAO instance and returns its document id unchanged.
        ''' </summary>
        Public Function GetDocumentId() As Integer
            Dim configPacDao As New CLS_ConfiguracionPacDAO
            Return configPacDao.GetDocumentId()
        End Function

        ''' <summary>
        ''' Selects header rows whose Code is null or empty through the ISNULL filter, then negates
        ''' each numeric NUM_DOC and blanks both credential fields. Update writes the changes back.
        ''' Nothing is written when no row matches.
        ''' </summary>
        Public Shared Sub DefaultValue()
            Dim BookDataset As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset
            BookDataset = New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset(CLS_ConfiguracionPacBAL.BookName, String.Format("ISNULL({0},'') = ''", "Code"))
            If BookDataset IsNot Nothing AndAlso BookDataset.HeaderTable.Rows.Count > 0 Then
                For Each drw As DataRow In BookDataset.HeaderTable.Rows
                    ' Non-numeric NUM_DOC values are left alone. Each run flips the sign, because
                    ' IsNumeric accepts negative text: 3 becomes -3, and a second run on the same
                    ' row gives 3 again.
                    If IsNumeric(drw("NUM_DOC").ToString) Then
                        drw("NUM_DOC") = -Convert.ToInt32(drw("NUM_DOC"))
                    End If
                    drw("UsuarioPAC") = ""
                    drw("PasswordPAC") = ""
                Next
                BookDataset.Update()
            End If
        End Sub

        ''' <summary>
        ''' Returns 0 for Nothing. An ID of zero or less is inserted, and the DAO's insert result is
        ''' returned. Otherwise the row is updated, and the existing ID is returned only when the
        ''' update reports more than zero rows: ID 7 with result 1 gives 7, and with result 0 gives
        ''' 0.
        ''' </summary>
        Public Function SaveCredentials(ByVal config_pac_info As EntityObjects.CLS_ConfiguracionPacInfo) As Integer
            Try
                If config_pac_info IsNot Nothing Then
                    m_ConfigurationPacDAO = New CLS_ConfiguracionPacDAO
                    If config_pac_info.ID <= 0 Then
                        Return m_ConfigurationPacDAO.InsertCredentials(config_pac_info)
                    Else
                        Dim result As Integer = m_ConfigurationPacDAO.UpdateCredentials(config_pac_info)
                        Return If(result > 0, config_pac_info.ID, 0)
                    End If
                Else
                    Return 0
                End If

            Catch ex As Exception
                ' The rethrown exception carries only the text SaveCredentials, not the original
                ' message.
                Throw New Exception("SaveCredentials")

            End Try
        End Function
    End Class
End Namespace
