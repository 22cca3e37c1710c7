Imports System.IO
Imports System.Xml.Serialization
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entities

''' <summary>
''' Keeps the multi-company configuration (each company's RFC and its Facturak database) in an XML file,
''' by default "MultiEConfig.xml" in the working directory.
''' </summary>
Public Class CLS_MultiEConfigInfo_DAL

    Public Const FileName As String = "MultiEConfig.xml"
    Private ReadOnly _pathFile As String

    Public Sub New()
        Me.New(Path.Combine(Environment.CurrentDirectory, FileName))
    End Sub

    Public Sub New(ByVal pathFile As String)
        _pathFile = pathFile
    End Sub

    Public Function GetConfiguration() As CLS_COMPANIES_Info
        Return LoadFromFile()
    End Function

    ''' <summary>
    ''' A missing file gives a configuration with no companies.
    ''' </summary>
    Public Function LoadFromFile() As CLS_COMPANIES_Info
        If Not File.Exists(_pathFile) Then Return New CLS_COMPANIES_Info With {.COMPANIES = New List(Of CONFIGURATION)}
        Using reader As New StreamReader(_pathFile)
            Return CType(New XmlSerializer(GetType(CLS_COMPANIES_Info)).Deserialize(reader), CLS_COMPANIES_Info)
        End Using
    End Function

    Public Sub SaveToFile(ByVal historicsConfiguration As CLS_COMPANIES_Info)
        Using writer As New StreamWriter(_pathFile, False, System.Text.Encoding.UTF8)
            Call New XmlSerializer(GetType(CLS_COMPANIES_Info)).Serialize(writer, historicsConfiguration)
        End Using
    End Sub

End Class
