' Stands in for the maker's SAT blacklist services: Minetra's Service (LoadBlacklist, LoadBlacklistIndividual) loads the
' SAT's article 69 and 69-B lists from the five workbooks kept in DATADIR (the names and layout the lib's
' CLS_ListanegraBAL downloads: first sheet, RFC in column 1, name in column 2); FacturakService's ValidateArticulo69Ex
' and ValidateArticulo69BEx answer from what was loaded, with each list's type as CLS_ListanegraBAL numbers them.
Imports ClosedXML.Excel

Public Module ListasSat
    Private ReadOnly Ns As XNamespace = "http://tempuri.org/"
    ' Workbook -> type: 1 incumplidos, 2 no localizados (article 69); 3 presuntos, 4 definitivos, 5 desvirtuaron (69-B).
    Private ReadOnly Workbooks As String() = {"globalIncumplidos", "globalNoLocalizados", "globalPresuntos", "globalDefinitivos", "globalDesvirtuaron"}
    Private ReadOnly Lock As New Object
    Private DataDir As String
    ' Type -> (RFC -> name), as last loaded.
    Private Lists As New Dictionary(Of Integer, Dictionary(Of String, String))

    Public Sub Open(dataDir_ As String)
        DataDir = dataDir_
    End Sub

    ''' <summary>The five lists as one: all are replaced, or (a workbook missing or unreadable) none.</summary>
    Public Function LoadBlacklist(call_ As XElement) As XElement
        Dim loaded As New Dictionary(Of Integer, Dictionary(Of String, String))
        For i = 0 To Workbooks.Length - 1
            loaded(i + 1) = ReadWorkbook(Workbooks(i))
        Next
        SyncLock Lock
            Lists = loaded
        End SyncLock
        Return New XElement(Ns + "LoadBlacklistResponse")
    End Function

    ''' <summary>Each list on its own: a workbook that is there replaces its list, the others keep what they had.</summary>
    Public Function LoadBlacklistIndividual(call_ As XElement) As XElement
        For i = 0 To Workbooks.Length - 1
            If Not File.Exists(WorkbookPath(Workbooks(i))) Then Continue For
            Dim list = ReadWorkbook(Workbooks(i))
            SyncLock Lock
                Lists(i + 1) = list
            End SyncLock
        Next
        Return New XElement(Ns + "LoadBlacklistIndividualResponse")
    End Function

    Public Function ValidateArticulo69Ex(call_ As XElement) As XElement
        Dim rfc = CStr(call_.Element(Ns + "RFC")).Trim().ToUpperInvariant()
        Dim hit = Find(rfc, 1, 2)
        Return New XElement(Ns + "ValidateArticulo69ExResponse", New XElement(Ns + "ValidateArticulo69ExResult",
            New XElement(Ns + "RFC", rfc), New XElement(Ns + "RazonSocial", hit.Item2), New XElement(Ns + "Tipo", hit.Item1),
            New XElement(Ns + "Persona", If(rfc.Length = 13, "Física", "Moral")), New XElement(Ns + "IsArticulo69", hit.Item1 <> "")))
    End Function

    Public Function ValidateArticulo69BEx(call_ As XElement) As XElement
        Dim rfc = CStr(call_.Element(Ns + "RFC")).Trim().ToUpperInvariant()
        Dim hit = Find(rfc, 3, 5)
        Return New XElement(Ns + "ValidateArticulo69BExResponse", New XElement(Ns + "ValidateArticulo69BExResult",
            New XElement(Ns + "RFC", rfc), New XElement(Ns + "RazonSocial", hit.Item2), New XElement(Ns + "Tipo", hit.Item1),
            New XElement(Ns + "IsArticulo69", hit.Item1 <> "")))
    End Function

    ''' <summary>The types (comma-separated) of the lists first..last that hold the RFC, and the name they give it.</summary>
    Private Function Find(rfc As String, first As Integer, last As Integer) As Tuple(Of String, String)
        Dim types As New List(Of String)
        Dim name = ""
        SyncLock Lock
            For t = first To last
                Dim list As Dictionary(Of String, String) = Nothing
                If Lists.TryGetValue(t, list) AndAlso list.ContainsKey(rfc) Then
                    types.Add(CStr(t))
                    If name = "" Then name = list(rfc)
                End If
            Next
        End SyncLock
        Return Tuple.Create(String.Join(",", types), name)
    End Function

    Private Function WorkbookPath(name As String) As String
        Return Path.Combine(DataDir, name & ".xlsx")
    End Function

    ''' <summary>RFC -> name of the workbook's first sheet, skipping empty rows and the header ("RFC").</summary>
    Private Function ReadWorkbook(name As String) As Dictionary(Of String, String)
        Dim file_ = WorkbookPath(name)
        If Not File.Exists(file_) Then Throw New FileNotFoundException("No está la lista del SAT " & file_)
        Dim list As New Dictionary(Of String, String)
        Using book As New XLWorkbook(file_)
            For Each row In book.Worksheet(1).RowsUsed()
                Dim rfc = row.Cell(1).GetString().Trim().ToUpperInvariant()
                If rfc <> "" AndAlso rfc <> "RFC" Then list(rfc) = row.Cell(2).GetString().Trim()
            Next
        End Using
        Return list
    End Function
End Module
