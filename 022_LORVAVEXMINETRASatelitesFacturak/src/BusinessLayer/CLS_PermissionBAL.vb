Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer

Namespace BusinessLayer
    ''' <summary>
    ''' Los permisos de cada usuario sobre las opciones de los programas de Facturak (book
    ''' eFact_UserPermission, ver CLS_PermissionDAO). Cada permiso ocupa una posición fija en
    ''' CLS_PERMISOS; las pantallas habilitan sus botones con esas posiciones.
    ''' </summary>
    Public Class CLS_PermissionBAL
        Private ReadOnly m_DAO As New CLS_PermissionDAO

        ''' <summary>
        ''' Posiciones de los permisos en CLS_PERMISOS que las pantallas nombran.
        ''' </summary>
        Public Enum PermissionsEnum
            EditAddenda = 3
            ViewPreviewSendings = 10
            MarkAsSendPendingDocuments = 11
            DescartSendPendingDocuments = 12
            ViewXMLPendingDocuments = 13
        End Enum

        ''' <summary>
        ''' Posiciones en CLS_PERMISOS de las acciones sobre los comprobantes emitidos que las pantallas nombran.
        ''' </summary>
        Public Enum eAction
            VistaPreliminarCFDI = 10
            ConsultarXML = 13
            RetryCancelCFDI = 15
            DescargarXML = 17
            PagarFactura = 21
        End Enum

        ''' <summary>
        ''' Descripción de cada posición de CLS_PERMISOS que leen las pantallas; Nothing en las
        ''' posiciones que ninguna usa (no se registran y valen True).
        ''' </summary>
        Private Shared ReadOnly FacturakPermissions As String() = {
            "Prefacturas: Nueva",
            "Prefacturas: Editar",
            "Prefacturas: Vista previa",
            "Addenda",
            "Prefacturas: Generar CFD",
            Nothing, Nothing, Nothing, Nothing, Nothing,
            "Comprobantes: Vista previa",
            "Comprobantes: Enviar / Reenviar",
            "Envíos pendientes: Descartar",
            "Comprobantes: Ver XML",
            "Comprobantes: Agregar addenda",
            "Comprobantes: Copiar operación",
            "Comprobantes: Cancelar",
            "Comprobantes: Exportar XML",
            "Comprobantes: Validar contra el SAT",
            Nothing,
            "Facturas fijas: Eliminar",
            "Comprobantes: Pagar factura",
            "Comprobantes: Factoraje",
            "Cancelaciones pendientes",
            "Facturas fijas: Editar periodicidad"}

        Public Property ConnectionString As String
            Get
                Return m_DAO.ConnectionString
            End Get
            Set(value As String)
                m_DAO.ConnectionString = value
            End Set
        End Property

        ''' <summary>
        ''' Verifica el book de permisos y da de alta, permitido, el valor por omisión de cada
        ''' permiso que aún no lo tenga. Los valores ya guardados no se tocan.
        ''' </summary>
        Public Sub VerifyFacturakPermissions()
            Try
                VerifyPermissions("Facturak")
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_PermissionBAL.VerifyFacturakPermissions: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Zalrevik abre las mismas pantallas de Facturak, que leen GetUserPermissionsOverFacturak,
        ''' así que verifica el mismo book y los mismos valores por omisión cuando se instala.
        ''' </summary>
        Public Sub VerifyZalrevikPermissions()
            Try
                VerifyPermissions("Zalrevik")
            Catch ex As Exception
                Throw New Exception(String.Format("CLS_PermissionBAL.VerifyZalrevikPermissions: {0}", ex.Message))
            End Try
        End Sub

        Private Sub VerifyPermissions(AssemblyName As String)
            Dim Book As New CLS_Book(ConnectionString)
            Book.VerifyBookStruct(GetBookStructure(AssemblyName))

            Dim Registrados As New HashSet(Of Integer)
            Dim dt As DataTable = m_DAO.GetPermissions("")
            If dt IsNot Nothing Then
                For Each Row As DataRow In dt.Rows
                    If Not IsDBNull(Row("Permiso")) Then Registrados.Add(CInt(Row("Permiso")))
                Next
            End If

            For i As Integer = 0 To FacturakPermissions.Length - 1
                If FacturakPermissions(i) Is Nothing OrElse Registrados.Contains(i) Then Continue For
                m_DAO.Insert(i, FacturakPermissions(i), True, "")
            Next
        End Sub

        ''' <summary>
        ''' Los permisos del usuario firmado (gUsuario) por posición: el registro del usuario, o
        ''' el valor por omisión, o True cuando la posición no tiene registro. Nothing cuando no
        ''' hay usuario o el book aún no existe; las pantallas dejan entonces sus botones como están.
        ''' </summary>
        Public Function GetUserPermissionsOverFacturak() As LORVAVEX.PROCNASA.Classes.CLS_PERMISOS
            If LORVAVEX.PROCNASA.GLOBAL.gUsuario Is Nothing Then Return Nothing

            Dim dt As DataTable = m_DAO.GetPermissions(LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login)
            If dt Is Nothing Then Return Nothing

            ' The EVRERA name derives from the PROCNASA one, so this object serves the screens
            ' that hold the result under either name.
            Dim Permisos As New LORVAVEX.EVRERA.Classes.CLS_PERMISOS
            For i As Integer = 0 To FacturakPermissions.Length - 1
                Permisos.Add(True)
            Next

            ' The defaults come first and the user's own rows after them, so the user's win.
            For Each Row As DataRow In dt.Rows
                If IsDBNull(Row("Permiso")) Then Continue For
                Dim Posicion As Integer = CInt(Row("Permiso"))
                If Posicion < 0 Then Continue For
                While Permisos.Count <= Posicion
                    Permisos.Add(True)
                End While
                Permisos(Posicion) = Not IsDBNull(Row("Permitido")) AndAlso CInt(Row("Permitido")) <> 0
            Next
            Return Permisos
        End Function

        ''' <summary>
        ''' El book de permisos: AsignadoAUsuario (vacío = valor por omisión), Permiso (posición),
        ''' Descripcion y Permitido.
        ''' </summary>
        Private Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
            Dim fields As New CLS_Template_Field_Collection
            fields.Add(New CLS_Template_Fields With {.Coord_X = 5, .Coord_Y = 5, .Description = "Usuario", .FieldName = "AsignadoAUsuario",
                .FieldType = "TEXTO", .Length = 100, .SectionType = "E"c, .TabIndex = 5, .Width = 112,
                .Documentation = "Login del usuario; vacío para el valor por omisión del permiso."})
            fields.Add(New CLS_Template_Fields With {.Coord_X = 5, .Coord_Y = 25, .Description = "Permiso", .FieldName = "Permiso",
                .FieldType = "NUMERO", .isMandatory = True, .SectionType = "E"c, .TabIndex = 10, .Width = 112})
            fields.Add(New CLS_Template_Fields With {.Coord_X = 5, .Coord_Y = 45, .Description = "Descripción", .FieldName = "Descripcion",
                .FieldType = "TEXTO", .Length = 200, .SectionType = "E"c, .TabIndex = 15, .Width = 400})
            fields.Add(New CLS_Template_Fields With {.Coord_X = 5, .Coord_Y = 65, .Description = "Permitido", .FieldName = "Permitido",
                .FieldType = "SINO", .SectionType = "E"c, .TabIndex = 20, .Width = 112})
            Dim book As New CLS_BookInfo With {.Description = "Permisos por usuario", .IsForModule = True, .Name = CLS_PermissionDAO.m_BookNamePrefix}
            Dim template As New CLS_Template With {.Description = CLS_PermissionDAO.m_BookNamePrefix, .Fields = fields, .Version = "1.0.0.0"}
            Return New CLS_BookStructure(AssemblyName, book, book.Description, template)
        End Function
    End Class
End Namespace
