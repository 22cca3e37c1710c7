Imports LORVAVEX.PDFREADER
Imports DevExpress.Pdf
Imports System.IO
Imports System.Drawing

Namespace BusinessLayer
''' <summary>
''' Shared helpers that open a PDF with PdfDocumentProcessor, extract data from it and always close
''' it again. Each public method comes as a FileInfo, Stream and path overload that share one
''' private worker taking the open processor.
''' </summary>
Public Class CLS_PdfReader

    ''' <summary>
    ''' Lee un archivo de PDF y regresa los datos.
    ''' </summary>
    ''' <param name="fInfo">Informaci√≥n del archivo a leer.</param>
    ''' <returns>Genera un listado de tipo PdfPageData con la informaci√≥n del archivo</returns>
    Public Shared Function GetPdfData(ByVal fInfo As FileInfo) As List(Of PdfPageData)
        Try
            ' A missing argument or file returns Nothing instead of throwing. A loaded document
            ' with no pages returns an empty list, so callers can tell the two cases apart.
            If fInfo Is Nothing Then Return Nothing
            ' FileInfo caches its state when first read, so it is refreshed to make Exists reflect
            ' the file as it is now.
            fInfo.Refresh()
            If Not fInfo.Exists Then Return Nothing
            Using PdfReader = New PdfDocumentProcessor()
                Try
                    PdfReader.LoadDocument(fInfo.FullName)
                    ' The worker builds the full list before Finally closes the document, so the
                    ' returned data does not depend on the document staying open.
                    Return GetPdfData(PdfReader)
                Finally
                    ' CloseDocument runs before the Using block disposes the processor. Its errors
                    ' are swallowed so they cannot replace the result already being returned or
                    ' the exception already propagating.
                    Try
                        PdfReader.CloseDocument()
                    Catch
                    End Try
                End Try
            End Using
        Catch ex As Exception
            ' Callers always receive a plain Exception whose message starts with the method name.
            ' The original exception type and stack trace are not attached.
            Throw New Exception(String.Format("GetPdfData: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Lee un stream de un archivo de PDF y regresa los datos.
    ''' </summary>
    ''' <param name="FileStream">Stream que contiene un archivo PDF.</param>
    ''' <returns>Genera un listado de tipo PdfPageData con la informaci√≥n del archivo</returns>
    Public Shared Function GetPdfData(ByVal FileStream As Stream) As List(Of PdfPageData)
        Try
            If FileStream Is Nothing Then Return Nothing
            Using PdfReader = New PdfDocumentProcessor()
                Try
                    ' This method never closes or disposes the stream; the caller keeps ownership
                    ' of it.
                    PdfReader.LoadDocument(FileStream)
                    Return GetPdfData(PdfReader)
                Finally
                    Try
                        PdfReader.CloseDocument()
                    Catch
                    End Try
                End Try
            End Using
        Catch ex As Exception
            Throw New Exception(String.Format("GetPdfData: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Lee un archivo de PDF y regresa los datos.
    ''' </summary>
    ''' <param name="FileName">Path completo del archivo a leer.</param>
    ''' <returns>Genera un listado de tipo PdfPageData con la informaci√≥n del archivo</returns>
    Public Shared Function GetPdfData(ByVal FileName As String) As List(Of PdfPageData)
        Try
            ' An empty path or a file that does not exist returns Nothing before any processor is
            ' created.
            If String.IsNullOrEmpty(FileName) OrElse Not File.Exists(FileName) Then Return Nothing
            Using PdfReader = New PdfDocumentProcessor()
                Try
                    PdfReader.LoadDocument(FileName)
                    Return GetPdfData(PdfReader)
                Finally
                    Try
                        PdfReader.CloseDocument()
                    Catch
                    End Try
                End Try
            End Using
        Catch ex As Exception
            Throw New Exception(String.Format("GetPdfData: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Extrae informaci√≥n de un archivio de PDF
    ''' </summary>
    ''' <param name="PdfProcessor">PDF abierto.</param>
    ''' <returns>Genera un listado de tipo PdfPageData con la informaci√≥n del archivo</returns>
    Private Shared Function GetPdfData(ByVal PdfProcessor As PdfDocumentProcessor) As List(Of PdfPageData)
        Dim rtn As New List(Of PdfPageData)
        ' With no processor or no loaded document, the result is an empty list rather than
        ' Nothing.
        If PdfProcessor IsNot Nothing AndAlso PdfProcessor.Document IsNot Nothing Then
            For pIndex = 0 To PdfProcessor.Document.Pages.Count - 1
                Dim pPage As New PdfPageData
                ' GetPageText takes a 1-based page number while Pages.Item takes a 0-based index,
                ' so pIndex + 1 and pIndex refer to the same page. Keep both offsets in step if
                ' the loop changes.
                pPage.Text = PdfProcessor.GetPageText(pIndex + 1)
                Dim Page = PdfProcessor.Document.Pages.Item(pIndex)
                ' Annotations stays Nothing when the page has none. It can still end up an empty
                ' list when every annotation has blank contents, so callers must handle both
                ' cases.
                If Page.Annotations IsNot Nothing AndAlso Page.Annotations.Count > 0 Then
                    pPage.Annotations = New List(Of String)
                    For Each pAnn In Page.Annotations
                        If Not String.IsNullOrWhiteSpace(pAnn.Contents) Then
                            pPage.Annotations.Add(pAnn.Contents)
                        End If
                    Next
                End If
                ' Only images inside the page trim box are requested, so content outside it is not
                ' returned.
                Dim bmp As List(Of Bitmap) = CType(PdfProcessor.GetImages(New PdfDocumentArea(pIndex + 1, Page.TrimBox)), List(Of Bitmap))
                ' Images stays Nothing when the page has no embedded pictures, not an empty list.
                If bmp IsNot Nothing AndAlso bmp.Count > 0 Then
                    pPage.Images = New List(Of Image)
                    For Each bitMap In bmp
                        ' This is a widening reference assignment, so the list holds the same
                        ' Bitmap object, not a copy.
                        Dim nBitMap As Image = bitMap
                        pPage.Images.Add(nBitMap)
                    Next
                End If
                ' The bitmap size grows with the trim box width: a trim box 612 points wide gives
                ' 612 * 4 = 2448. CInt rounds a fractional width to the nearest whole number.
                pPage.PageAsImage = PdfProcessor.CreateBitmap((pIndex + 1), CInt(Page.TrimBox.Width * 4))
                rtn.Add(pPage)
            Next
        End If
        Return rtn
    End Function

    ''' <summary>
    ''' Lee un archivo de PDF y regresa los datos.
    ''' </summary>
    ''' <param name="fInfo">Informaci√≥n del archivo a leer</param>
    ''' <returns>Genera una lista de tipo string con el texto de cada p√°gina contenida en el archivo</returns>
    Public Shared Function GetPdfText(ByVal fInfo As FileInfo) As List(Of PdfPageData)
        Try
            If fInfo Is Nothing Then Return Nothing
            fInfo.Refresh()
            If Not fInfo.Exists Then Return Nothing
            Using PdfReader = New PdfDocumentProcessor()
                Try
                    PdfReader.LoadDocument(fInfo.FullName)
                    Return GetPdfText(PdfReader)
                Finally
                    Try
                        PdfReader.CloseDocument()
                    Catch
                    End Try
                End Try
            End Using
        Catch ex As Exception
            Throw New Exception(String.Format("GetPdfText: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Lee un stream de un archivo de PDF y regresa los datos.
    ''' </summary>
    ''' <param name="FileStream">Stream que contiene un archivo PDF.</param>
    ''' <returns>Genera una lista de tipo string con el texto de cada p√°gina contenida en el archivo</returns>
    Public Shared Function GetPdfText(ByVal FileStream As Stream) As List(Of PdfPageData)
        Try
            ' A missing stream returns Nothing. Any load failure is rethrown with the GetPdfText
            ' prefix.
            If FileStream Is Nothing Then Return Nothing
            Using PdfReader = New PdfDocumentProcessor()
                Try
                    PdfReader.LoadDocument(FileStream)
                    Return GetPdfText(PdfReader)
                Finally
                    Try
                        PdfReader.CloseDocument()
                    Catch
                    End Try
                End Try
            End Using
        Catch ex As Exception
            Throw New Exception(String.Format("GetPdfText: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Lee un archivo de PDF y regresa los datos.
    ''' </summary>
    ''' <param name="FileName">Path completo del archivo a leer.</param>
    ''' <returns>Genera una lista de tipo string con el texto de cada p√°gina contenida en el archivo</returns>
    Public Shared Function GetPdfText(ByVal FileName As String) As List(Of PdfPageData)
        Try
            If String.IsNullOrEmpty(FileName) OrElse Not File.Exists(FileName) Then Return Nothing
            Using PdfReader = New PdfDocumentProcessor()
                Try
                    PdfReader.LoadDocument(FileName)
                    Return GetPdfText(PdfReader)
                Finally
                    Try
                        PdfReader.CloseDocument()
                    Catch
                    End Try
                End Try
            End Using
        Catch ex As Exception
            Throw New Exception(String.Format("GetPdfText: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Lee el texto de cada una de las p√°ginas de un PDF abierto y lo coloca en una lista de tipo String 
    ''' </summary>
    ''' <param name="PdfProcessor">PDF abierto.</param>
    ''' <returns>Genera una lista de tipo string con el texto de cada p√°gina</returns>
    Private Shared Function GetPdfText(ByVal PdfProcessor As PdfDocumentProcessor) As List(Of PdfPageData)
        ' This is the same per-page pass as GetPdfData without image extraction or rendering, so
        ' Images and PageAsImage are left unset on every entry.
        Dim rtn As New List(Of PdfPageData)
        If PdfProcessor IsNot Nothing AndAlso PdfProcessor.Document IsNot Nothing Then
            For pIndex = 0 To PdfProcessor.Document.Pages.Count - 1
                Dim pPage As New PdfPageData
                pPage.Text = PdfProcessor.GetPageText(pIndex + 1)
                Dim Page = PdfProcessor.Document.Pages.Item(pIndex)
                If Page.Annotations IsNot Nothing AndAlso Page.Annotations.Count > 0 Then
                    pPage.Annotations = New List(Of String)
                    For Each pAnn In Page.Annotations
                        If Not String.IsNullOrWhiteSpace(pAnn.Contents) Then
                            pPage.Annotations.Add(pAnn.Contents)
                        End If
                    Next
                End If
                rtn.Add(pPage)
            Next
        End If
        Return rtn
    End Function

    ''' <summary>
    ''' Lee un archivo de PDF y regresa los datos.
    ''' </summary>
    ''' <param name="fInfo">Informaci√≥n del archivo a leer</param>
    ''' <returns>Genera una lista con imagenes que se encuentran en el archivo.</returns>
    Public Shared Function GetPdfImages(ByVal fInfo As FileInfo) As List(Of Image)
        Try
            If fInfo Is Nothing Then Return Nothing
            fInfo.Refresh()
            If Not fInfo.Exists Then Return Nothing
            ' The FileInfo overload checks existence and then loads by full path, so the file must
            ' still exist when LoadDocument runs.
            Using PdfReader As New PdfDocumentProcessor()
                Try
                    PdfReader.LoadDocument(fInfo.FullName)
                    Return GetPdfImages(PdfReader)
                Finally
                    Try
                        PdfReader.CloseDocument()
                    Catch
                    End Try
                End Try
            End Using
        Catch ex As Exception
            Throw New Exception(String.Format("GetPdfImages: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Lee un stream de un archivo de PDF y regresa los datos.
    ''' </summary>
    ''' <param name="FileStream">Stream que contiene un archivo PDF.</param>
    ''' <returns>Genera una lista con imagenes que se encuentran en el archivo.</returns>
    Public Shared Function GetPdfImages(ByVal FileStream As Stream) As List(Of Image)
        Try
            If FileStream Is Nothing Then Return Nothing
            Using PdfReader = New PdfDocumentProcessor()
                Try
                    PdfReader.LoadDocument(FileStream)
                    Return GetPdfImages(PdfReader)
                Finally
                    Try
                        PdfReader.CloseDocument()
                    Catch
                    End Try
                End Try
            End Using
        Catch ex As Exception
            Throw New Exception(String.Format("GetPdfImages: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Lee un archivo de PDF y regresa los datos.
    ''' </summary>
    ''' <param name="FileName">Path completo del archivo a leer.</param>
    ''' <returns>Genera una lista con imagenes que se encuentran en el archivo.</returns>
    Public Shared Function GetPdfImages(ByVal FileName As String) As List(Of Image)
        Try
            If String.IsNullOrEmpty(FileName) OrElse Not File.Exists(FileName) Then Return Nothing
            Using PdfReader = New PdfDocumentProcessor()
                Try
                    PdfReader.LoadDocument(FileName)
                    Return GetPdfImages(PdfReader)
                Finally
                    Try
                        PdfReader.CloseDocument()
                    Catch
                    End Try
                End Try
            End Using
        Catch ex As Exception
            Throw New Exception(String.Format("GetPdfImages: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Extrae las im√°genes de un archivio de PDF
    ''' </summary>
    ''' <param name="PdfProcessor">PDF abierto.</param>
    ''' <returns>Genera un listado de imagenes.</returns>
    Private Shared Function GetPdfImages(ByVal PdfProcessor As PdfDocumentProcessor) As List(Of Image)
        Dim rtn As New List(Of Image)
        If PdfProcessor IsNot Nothing AndAlso PdfProcessor.Document IsNot Nothing Then
            ' Images from all pages are flattened into one list in page order, and page boundaries
            ' are not kept.
            For pIndex = 0 To PdfProcessor.Document.Pages.Count - 1
                Dim Page = PdfProcessor.Document.Pages.Item(pIndex)
                Dim bmp As List(Of Bitmap) = CType(PdfProcessor.GetImages(New PdfDocumentArea(pIndex + 1, Page.TrimBox)), List(Of Bitmap))
                If bmp IsNot Nothing AndAlso bmp.Count > 0 Then
                    For Each bitMap In bmp
                        Dim nBitMap As Image = bitMap
                        ' Nothing entries are skipped, so the list holds only real images.
                        If nBitMap IsNot Nothing Then rtn.Add(nBitMap)
                    Next
                End If
            Next
        End If
        Return rtn
    End Function

    ''' <summary>
    ''' Lee un archivo de PDF y regresa los datos.
    ''' </summary>
    ''' <param name="fInfo">Informaci√≥n del archivo a leer</param>
    ''' <returns>Genera una lista con imagenes creadas de cada p√°gina que se encuentran en el archivo.</returns>
    Public Shared Function GetPdfPagesAsImages(ByVal fInfo As FileInfo) As List(Of Image)
        Try
            If fInfo Is Nothing Then Return Nothing
            fInfo.Refresh()
            If Not fInfo.Exists Then Return Nothing
            Using PdfReader As New PdfDocumentProcessor()
                Try
                    PdfReader.LoadDocument(fInfo.FullName)
                    Return GetPdfPagesAsImages(PdfReader)
                Finally
                    Try
                        PdfReader.CloseDocument()
                    Catch
                    End Try
                End Try
            End Using
        Catch ex As Exception
            Throw New Exception(String.Format("GetPdfPagesAsImages: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Lee un stream de un archivo de PDF y regresa los datos.
    ''' </summary>
    ''' <param name="FileStream">Stream que contiene un archivo PDF.</param>
    ''' <returns>Genera una lista con imagenes creadas de cada p√°gina que se encuentran en el archivo.</returns>
    Public Shared Function GetPdfPagesAsImages(ByVal FileStream As Stream) As List(Of Image)
        Try
            If FileStream Is Nothing Then Return Nothing
            Using PdfReader = New PdfDocumentProcessor()
                Try
                    PdfReader.LoadDocument(FileStream)
                    Return GetPdfPagesAsImages(PdfReader)
                Finally
                    Try
                        PdfReader.CloseDocument()
                    Catch
                    End Try
                End Try
            End Using
        Catch ex As Exception
            Throw New Exception(String.Format("GetPdfPagesAsImages: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Lee un archivo de PDF y regresa los datos.
    ''' </summary>
    ''' <param name="FileName">Path completo del archivo a leer.</param>
    ''' <returns>Genera una lista con imagenes creadas de cada p√°gina que se encuentran en el archivo.</returns>
    Public Shared Function GetPdfPagesAsImages(ByVal FileName As String) As List(Of Image)
        Try
            If String.IsNullOrEmpty(FileName) OrElse Not File.Exists(FileName) Then Return Nothing
            Using PdfReader = New PdfDocumentProcessor()
                Try
                    PdfReader.LoadDocument(FileName)
                    Return GetPdfPagesAsImages(PdfReader)
                Finally
                    Try
                        PdfReader.CloseDocument()
                    Catch
                    End Try
                End Try
            End Using
        Catch ex As Exception
            Throw New Exception(String.Format("GetPdfPagesAsImages: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Genera imagenes de cada p√°gina de un archivo.
    ''' </summary>
    ''' <param name="PdfProcessor">PDF abierto.</param>
    ''' <returns>Genera un listado de imagenes.</returns>
    Private Shared Function GetPdfPagesAsImages(ByVal PdfProcessor As PdfDocumentProcessor) As List(Of Image)
        Dim rtn As New List(Of Image)
        If PdfProcessor IsNot Nothing AndAlso PdfProcessor.Document IsNot Nothing Then
            For pIndex = 0 To PdfProcessor.Document.Pages.Count - 1
                Dim Page = PdfProcessor.Document.Pages.Item(pIndex)
                ' This adds exactly one rendered image per page, so index i in the result
                ' corresponds to page i + 1.
                rtn.Add(PdfProcessor.CreateBitmap((pIndex + 1), CInt(Page.TrimBox.Width * 4)))
            Next
        End If
        Return rtn
    End Function

End Class
End Namespace
