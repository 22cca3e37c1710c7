' Wraps CLS_EstatusCobranzaDAL for a catalog of collection statuses. Inserts, updates,
' row-to-entity mapping, help verification and default installation all pass straight to one DAL
' instance, and ConnectionString exposes that instance's connection string.
' GetEstatusCobranzaBookStructure has the only logic of its own, building the book and template
' definition for the catalog.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.DataAccess

Public Class CLS_EstatusCobranzaBAL

#Region "Definiciones"

    ''' <summary>
    ''' Has nothing to initialize, because the DAL field is created by its own initializer.
    ''' </summary>
    Sub New()

    End Sub

    ''' <summary>
    ''' Every delegating method below goes through this one instance, so setting ConnectionString
    ''' configures all of them.
    ''' </summary>
    Private m_EstatusCobranzaDAL As New CLS_EstatusCobranzaDAL
    Public Property ConnectionString() As String
        Get
            Return m_EstatusCobranzaDAL.ConnectionString
        End Get
        Set(ByVal Value As String)
            m_EstatusCobranzaDAL.ConnectionString = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Para cambiar el cambio es necesario cambiar en la vista de SQL para VB y C#
    ''' </summary>
    Public Const BookName As String = "Estatus Cobranza"
    ''' <summary>
    ''' Stamped on the template built in GetEstatusCobranzaBookStructure.
    ''' </summary>
    Public Const TemplateVersion As String = "4.4.0.8"

    ''' <summary>
    ''' Returns whatever integer the DAL insert produces.
    ''' </summary>
    Public Function Insert(ByVal EstatusCobranzaInfo As CLS_EstatusCobranzaInfo) As Integer
        Return m_EstatusCobranzaDAL.Insert(EstatusCobranzaInfo)
    End Function
    ''' <summary>
    ''' Returns whatever integer the DAL update produces.
    ''' </summary>
    Public Function Update(ByVal EstatusCobranzaInfo As CLS_EstatusCobranzaInfo) As Integer
        Return m_EstatusCobranzaDAL.Update(EstatusCobranzaInfo)
    End Function
    ''' <summary>
    ''' Maps a single DataRow to an entity through the DAL.
    ''' </summary>
    Public Function GetentityObject(ByVal Row As System.Data.DataRow) As CLS_EstatusCobranzaInfo
        Return m_EstatusCobranzaDAL.GetentityObject(Row)
    End Function
    ''' <summary>
    ''' This private overload returns the DAL's list of entities instead of mapping one row.
    ''' </summary>
    Private Function GetentityObject() As System.Collections.Generic.List(Of CLS_EstatusCobranzaInfo)
        Return m_EstatusCobranzaDAL.GetentityObject()
    End Function
    ''' <summary>
    ''' Verifica y crea la ayuda de estado de cobranza
    ''' </summary>
    Public Function VerifyEstatusCobranzaHelp() As Integer
        Return m_EstatusCobranzaDAL.VerifyEstatusCobranzaHelp()
    End Function

    ''' <summary>
    ''' Instala ek catalogo de estatus
    ''' </summary>
    Public Function InstallDefaultValues() As Boolean
        Return m_EstatusCobranzaDAL.InstallDefaultValues()
    End Function

    ''' <summary>
    ''' Marks the book as belonging to a module, with ModuleName read from the AssemblyName
    ''' resource. It defines two mandatory TEXTO fields, Name at Y 20 and Description at Y 40, each
    ''' with length 500 and width 500. The template description reuses the book's Name, which equals
    ''' BookName, and the version is TemplateVersion.
    ''' </summary>
    Public Function GetEstatusCobranzaBookStructure(ByVal _AssemblyName As String) As CLS_BookStructure
        Try
            Dim Descripcion As String = "Book deayuda."
            Dim pBookEntity As New CLS_BookInfo
            With pBookEntity
                .ActualFolio = 1
                .InitialFolio = 1
                .LastUser = gUsuario.Login
                .Name = BookName
                .Description = "Catalogo de estatus de la cobranza"
                .IsForModule = True
                .ModuleName = My.Resources.AssemblyName
                .Status = 0
            End With
            Dim pTmpFields As New CLS_Template_Field_Collection
            Dim pfield As New CLS_Template_Fields
            With pfield
                .Coord_X = 0
                .Coord_Y = 20
                .Description = "Nombre :"
                .Documentation = "Nombre del estatus"
                .FieldName = "Name"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 500
                .Letter = ""
                .Read_Only = False
                .SectionType = CType("E", Char)
                .TabIndex = 5
                .Width = 500
            End With
            pTmpFields.Add(pfield)
            pfield = New CLS_Template_Fields
            With pfield
                .Coord_X = 0
                .Coord_Y = 40
                .Description = "Descripcion :"
                .Documentation = "Descripción del estatus de la cobranza."
                .FieldName = "Description"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 500
                .Letter = ""
                .Read_Only = False
                .SectionType = CType("E", Char)
                .TabIndex = 5
                .Width = 500
            End With
            pTmpFields.Add(pfield)
            Dim pTmpTemplate As New CLS_Template
            With pTmpTemplate
                .Description = pBookEntity.Name
                .Fields = pTmpFields
                .Version = TemplateVersion
            End With
            Return New CLS_BookStructure(_AssemblyName, pBookEntity, Descripcion, pTmpTemplate)
        Catch ex As Exception
            ' The message is written to the console and then rethrown as a plain Exception
            ' carrying this prefix.
            Dim _Message As String = "eFact.GetPrintTemplateBookStructure(): " & ex.Message
            Console.WriteLine(_Message)
            Throw New Exception(_Message)
        End Try
    End Function
End Class
