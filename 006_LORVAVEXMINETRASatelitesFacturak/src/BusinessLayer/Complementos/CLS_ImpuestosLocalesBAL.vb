' Defines the eBook books and the save path for two parallel record sets, local taxes and local
' retentions, one class each, following the same pattern. GetBookStructure builds book info and a
' template from the class's GetFieldCollectionStructure. It uses NameBook for both the book name
' and the template description, so the TypeModule value set before that call decides which book is
' described. Save forwards the same TypeModule to the class's DAL and inserts or updates by Id,
' optionally replacing the DAL's connection string first. Each class owns one DAL created with the
' object, so settings pushed onto it carry over to later calls.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Namespace BusinessLayer.Complementos
    ''' <summary>
    ''' The book name depends on TypeModule. Zalrevik uses BookName ("gImpuestosLocales"), and any
    ''' other value uses "vImpuestosLocales". Without a setting the module is ValidaNET, the enum's
    ''' zero value.
    ''' </summary>
    Public Class CLS_ImpuestosLocalesBAL
        ''' <summary>
        ''' One DAL per BAL instance; Save changes its ConnectionString and TypeModule in place, and
        ''' DeleteOld later runs with whatever values remain.
        ''' </summary>
        Dim ImpuestosLocalesDAL As New DataLayer.Complementos.CLS_ImpuestosLocalesDAL
        ''' <summary>
        ''' NameBook returns this constant for only one module value, so code that reads BookName
        ''' directly may not match the book GetBookStructure describes.
        ''' </summary>
        Public Const BookName As String = "gImpuestosLocales"
        Dim _TypeModule As TypeSystem
        Property TypeModule() As TypeSystem
            Get
                Return _TypeModule
            End Get
            Set(ByVal value As TypeSystem)
                _TypeModule = value
            End Set
        End Property
        Dim TemplateVersion As String = "1.0.0.0"
        ''' <summary>
        ''' Nested in this class, so it is a distinct type from
        ''' CLS_RetencionesLocalesBAL.TypeSystem, even though the members are the same.
        ''' </summary>
        Public Enum TypeSystem
            ValidaNET
            Zalrevik
        End Enum
        ''' <summary>
        ''' Folios start at 1, and LastUser is the login of the global gUsuario at call time.
        ''' Nothing here catches errors, so any failure while building reaches the caller unchanged.
        ''' </summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Dim Scroll As String = "Book para almacenar la información de los impuestos locales."
            Dim oBookInfo As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo
            oBookInfo.ActualFolio = 1
            oBookInfo.InitialFolio = 1
            oBookInfo.LastUser = PROCNASA.GLOBAL.gUsuario.Login
            ' NameBook is called again for the template description, so the book name and the
            ' description both follow the current TypeModule and stay equal.
            oBookInfo.Name = NameBook()
            oBookInfo.Description = "Impuestos locale."
            oBookInfo.Status = CoreFoundation.eBOOK.EntityObjects.CLS_BookInfo.eStatus.Activo
            Dim oTemplate As New CoreFoundation.eBook.BusinessLayer.CLS_Template
            oTemplate.Description = NameBook()
            oTemplate.Version = TemplateVersion
            oTemplate.Fields = GetFieldCollectionStructure()
            Return New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, oBookInfo, Scroll, oTemplate)
        End Function
        ''' <summary>
        ''' Builds four mandatory fields in section "E": IdComprobante, Version, TotaldeTraslados
        ''' and TotaldeRetenciones. TopLine supplies Y and LeftLine supplies TabIndex; they start at
        ''' 5 and 1 and grow by 20 and 5 per field, giving Y 5, 25, 45, 65 and TabIndex 1, 6, 11,
        ''' 16.
        ''' </summary>
        Public Function GetFieldCollectionStructure() As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
            Dim oFieldCollection As New CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
            Dim oField As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            Dim TopLine As Integer = 5, LeftLine As Integer = 1
            oField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            oField.Coord_X = 5
            oField.Coord_Y = TopLine
            oField.Description = "Id de Comprobante"
            oField.Documentation = "Id de Comprobante"
            oField.FieldName = "IdComprobante"
            oField.FieldType = "NUMERO"
            oField.isMandatory = True
            oField.Length = 50
            oField.SectionType = CType("E", Char)
            oField.TabIndex = LeftLine
            oFieldCollection.Add(oField)
            'Nuevo campo
            TopLine += 20
            LeftLine += 5
            oField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            oField.Coord_X = 5
            oField.Coord_Y = TopLine
            oField.Description = "Version"
            oField.Documentation = "Atributo requerido para expresar la versión del complemento"
            oField.FieldName = "Version"
            oField.FieldType = "TEXTO"
            oField.isMandatory = True
            ' Version is the only text field here and allows 250 characters; the numeric fields
            ' use length 50.
            oField.Length = 250
            oField.SectionType = CType("E", Char)
            oField.TabIndex = LeftLine
            oFieldCollection.Add(oField)
            'Nuevo campo
            TopLine += 20
            LeftLine += 5
            oField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            oField.Coord_X = 5
            oField.Coord_Y = TopLine
            oField.Description = "Impuesto Translado"
            oField.Documentation = "Atributo requerido para expresar la suma total de traslados aplicables"
            oField.FieldName = "TotaldeTraslados"
            oField.FieldType = "NUMERO"
            oField.isMandatory = True
            oField.Length = 50
            oField.SectionType = CType("E", Char)
            oField.TabIndex = LeftLine
            oFieldCollection.Add(oField)
            'Nuevo campo
            TopLine += 20
            LeftLine += 5
            oField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            oField.Coord_X = 5
            oField.Coord_Y = TopLine
            oField.Description = "Total Retenciones"
            oField.Documentation = "Atributo requerido para expresar la suma total de Retenciones aplicables"
            oField.FieldName = "TotaldeRetenciones"
            oField.FieldType = "NUMERO"
            oField.isMandatory = True
            oField.Length = 50
            oField.SectionType = CType("E", Char)
            oField.TabIndex = LeftLine
            oFieldCollection.Add(oField)
            Return oFieldCollection
        End Function
        ''' <summary>
        ''' Applies an optional connection string, passes TypeModule to the DAL, and then inserts
        ''' when Id is exactly 0 and updates otherwise, including for a negative Id. An insert
        ''' returns the DAL's result, while an update returns the Id the caller passed in.
        ''' </summary>
        Function Save(ByVal ImpuestoLocal As EntityObjects.Complementos.CLS_ImpuestosLocalesInfo, Optional ByVal ConnectionStrinDB As String = "") As Integer
            Try
                ' A blank or whitespace-only argument, which is the default, keeps the DAL's
                ' current connection string, possibly one set by an earlier call.
                If Not String.IsNullOrWhiteSpace(ConnectionStrinDB) Then
                    ImpuestosLocalesDAL.ConnectionString = ConnectionStrinDB
                End If
                ' Copied on every save, so the DAL works with this object's module as it stands at
                ' the moment of the call.
                ImpuestosLocalesDAL.TypeModule = _TypeModule
                If ImpuestoLocal.Id = 0 Then
                    Return ImpuestosLocalesDAL.Insert(ImpuestoLocal)
                Else
                    ImpuestosLocalesDAL.Update(ImpuestoLocal)
                    Return ImpuestoLocal.Id
                End If
            Catch ex As Exception
                ' Only the message is kept, prefixed with "save: ".
                Throw New Exception("save: " & ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Overridable, so a derived class can change the naming rule; GetBookStructure relies on
        ''' it for both the book name and the template description.
        ''' </summary>
        Public Overridable Function NameBook() As String
            If _TypeModule = TypeSystem.Zalrevik Then Return BookName
            Return "vImpuestosLocales"
        End Function
        ''' <summary>
        ''' Passes IdComprobante to the DAL's delete. It sets neither a connection string nor
        ''' TypeModule, so it uses whatever an earlier Save left on the DAL.
        ''' </summary>
        Public Sub DeleteOld(ByVal IdComprobante As Integer)
            Try
                ImpuestosLocalesDAL.DeleteOld(IdComprobante)
            Catch ex As Exception
                Throw New Exception("DeleteOld:" & ex.Message)
            End Try
        End Sub
    End Class
    ''' <summary>
    ''' Same TypeModule rule as CLS_ImpuestosLocalesBAL. Zalrevik uses "gRetencionesLocales", and
    ''' any other value uses "vRetencionesLocales".
    ''' </summary>
    Public Class CLS_RetencionesLocalesBAL
        ''' <summary>
        ''' Same per-instance DAL as in the taxes class: Save overwrites its connection string and
        ''' module, and the values persist on this object.
        ''' </summary>
        Dim ImpuestosRetencionLocalesDAL As New DataLayer.Complementos.CLS_RetencionesLocalesDAL
        Dim _TypeModule As TypeSystem
        Property TypeModule() As TypeSystem
            Get
                Return _TypeModule
            End Get
            Set(ByVal value As TypeSystem)
                _TypeModule = value
            End Set
        End Property
        ''' <summary>
        ''' Same members as the taxes class's enum, but a separate type.
        ''' </summary>
        Public Enum TypeSystem
            ValidaNET
            Zalrevik
        End Enum
        Dim TemplateVersion As String = "1.0.0.0"
        Public Const BookName As String = "gRetencionesLocales"
        ''' <summary>
        ''' Built like the taxes book, except that the book description is also passed as the scroll
        ''' text.
        ''' </summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Dim oBookInfo As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo
            oBookInfo.ActualFolio = 1
            oBookInfo.InitialFolio = 1
            oBookInfo.LastUser = PROCNASA.GLOBAL.gUsuario.Login
            oBookInfo.Name = NameBook()
            oBookInfo.Description = "Nodo opcional para la expresión de los impuestos locales retenidos"
            oBookInfo.Status = CoreFoundation.eBOOK.EntityObjects.CLS_BookInfo.eStatus.Activo
            Dim oTemplate As New CoreFoundation.eBook.BusinessLayer.CLS_Template
            oTemplate.Description = NameBook()
            oTemplate.Version = TemplateVersion
            oTemplate.Fields = GetFieldCollectionStructure()
            Return New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, oBookInfo, oBookInfo.Description, oTemplate)
        End Function
        ''' <summary>
        ''' Five mandatory fields in section "E": IdComprobante, IdImpuestoLocal, ImpLocRetenido,
        ''' TasadeRetencion and Importe. With TopLine from 5 stepping by 20 and LeftLine from 1
        ''' stepping by 5, they land at Y 5, 25, 45, 65, 85 with TabIndex 1, 6, 11, 16, 21.
        ''' </summary>
        Public Function GetFieldCollectionStructure() As CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
            Dim oFieldCollection As New CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
            Dim oField As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            Dim TopLine As Integer = 5, LeftLine As Integer = 1
            oField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            oField.Coord_X = 5
            oField.Coord_Y = TopLine
            oField.Description = "Id de comprobante"
            oField.Documentation = "Id de comprobante"
            oField.FieldName = "IdComprobante"
            oField.FieldType = "NUMERO"
            oField.isMandatory = True
            oField.Length = 50
            oField.SectionType = CType("E", Char)
            oField.TabIndex = LeftLine
            oFieldCollection.Add(oField)
            'Nuevo campo
            TopLine += 20
            LeftLine += 5
            oField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            oField.Coord_X = 5
            oField.Coord_Y = TopLine
            oField.Description = "Id de impuesto"
            oField.Documentation = "Id de impuesto"
            oField.FieldName = "IdImpuestoLocal"
            oField.FieldType = "NUMERO"
            oField.isMandatory = True
            oField.Length = 50
            oField.SectionType = CType("E", Char)
            oField.TabIndex = LeftLine
            oFieldCollection.Add(oField)
            'Nuevo campo
            TopLine += 20
            LeftLine += 5
            oField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            oField.Coord_X = 5
            oField.Coord_Y = TopLine
            oField.Description = "Impuesto"
            oField.Documentation = "Nombre del impuesto local retenido"
            ' The only text field in this template, allowing 250 characters; the others are
            ' numeric with length 50.
            oField.FieldName = "ImpLocRetenido"
            oField.FieldType = "TEXTO"
            oField.isMandatory = True
            oField.Length = 250
            oField.SectionType = CType("E", Char)
            oField.TabIndex = LeftLine
            oFieldCollection.Add(oField)
            'Nuevo campo
            TopLine += 20
            LeftLine += 5
            oField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            oField.Coord_X = 5
            oField.Coord_Y = TopLine
            oField.Description = "Tasa"
            oField.Documentation = "Porcentaje de retención del impuesto local"
            oField.FieldName = "TasadeRetencion"
            oField.FieldType = "NUMERO"
            oField.isMandatory = True
            oField.Length = 50
            oField.SectionType = CType("E", Char)
            oField.TabIndex = LeftLine
            oFieldCollection.Add(oField)
            'Nuevo campo
            TopLine += 20
            LeftLine += 5
            oField = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            oField.Coord_X = 5
            oField.Coord_Y = TopLine
            oField.Description = "Importe"
            oField.Documentation = "Monto del impuesto local retenido"
            oField.FieldName = "Importe"
            oField.FieldType = "NUMERO"
            oField.isMandatory = True
            oField.Length = 50
            oField.SectionType = CType("E", Char)
            oField.TabIndex = LeftLine
            oFieldCollection.Add(oField)
            Return oFieldCollection
        End Function
        ''' <summary>
        ''' Same flow as the taxes Save: Id 0 inserts and returns the DAL's result, and any other Id
        ''' updates and returns that Id unchanged.
        ''' </summary>
        Function Save(ByVal RetencionLocal As EntityObjects.Complementos.CLS_RetencionesLocalesInfo, Optional ByVal ConnectionStrinDB As String = "") As Integer
            Try
                ' A blank argument keeps the connection string the DAL already has.
                If Not String.IsNullOrWhiteSpace(ConnectionStrinDB) Then
                    ImpuestosRetencionLocalesDAL.ConnectionString = ConnectionStrinDB
                End If
                ImpuestosRetencionLocalesDAL.TypeModule = _TypeModule
                If RetencionLocal.Id = 0 Then
                    Return ImpuestosRetencionLocalesDAL.Insert(RetencionLocal)
                Else
                    ImpuestosRetencionLocalesDAL.Update(RetencionLocal)
                    Return RetencionLocal.Id
                End If
            Catch ex As Exception
                Throw New Exception("save: " & ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' GetBookStructure calls this twice, so TypeModule must be set before building the
        ''' structure.
        ''' </summary>
        Public Overridable Function NameBook() As String
            If _TypeModule = TypeSystem.Zalrevik Then Return BookName
            Return "vRetencionesLocales"
        End Function
    End Class
End Namespace
