' Finds purchase-order style numbers ("OCNH") in a PDF: 10 digits that start with 45 or 8.
' PdfGetAccountNumbers first reads the text layer page by page. On each page it runs a
' keyword-anchored search (FindOCNHByKeyWord over the GetNHKeyWords list) and then a free regex
' scan (FindOCNH). If nothing turns up and image search is enabled, it OCRs the embedded images,
' then the rendered pages, and disposes each image batch with ClearListOfImages.
' PdfContainRazonSocial checks whether a PDF's text contains a company name. NH_Revalidate
' re-attaches the PDF and reruns the internal NH validation with the row's NUM_DOC temporarily
' replaced.
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports CFDILib
Imports ClosedXML.Excel
Imports DevExpress.Utils
Imports LORVAVEX.Cryptography.MD5
Imports LORVAVEX.MINETRA.CoreFoundation.BusinessObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessObjects.V32
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.OCR
Imports LORVAVEX.PDFREADER
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.[GLOBAL].AUTENTICACION
Imports Oracle.ManagedDataAccess.Client
Imports System.Drawing
Imports System.Drawing.Imaging

Namespace BusinessLayer.Interfaces
Partial Public Class CLS_ImportCFDBAL
    ''' <summary>
    ''' Returns distinct, non-blank candidate numbers, in the order found. Text comes from the first
    ''' page that yields any number; OCR is used only when no page does. Margin widens the accepted
    ''' length for keyword hits in the text layer to 10±Margin digits. Any failure reaches the
    ''' caller as an exception prefixed "PdfGetPurchaseOrder:".
    ''' </summary>
    Public Function PdfGetAccountNumbers(PdfPath As String, Margin As Integer) As List(Of String)
        Try
            Dim AccountNumberList As New List(Of String)
            Dim OperationFound As Boolean = False
            Dim PdfTextList As List(Of PdfPageData)

            Try
                Try
                    ' Any exception from the primary reader sends the read to CLS_PdfReader. Only
                    ' when both readers fail does the error surface, as "PdfGetPurchaseOrder:
                    ' FILES_ERROR: ...".
                    PdfTextList = LORVAVEX.PDFREADER.PdfReader.GetPdfText(PdfPath)
                Catch
                    PdfTextList = CLS_PdfReader.GetPdfText(PdfPath)
                End Try
            Catch ex As Exception
                Throw New Exception($"FILES_ERROR: {ex.Message}")
            End Try

            If Not PdfTextList Is Nothing AndAlso
               PdfTextList.Count > 0 Then
                Dim KeyWordList As List(Of String) = GetNHKeyWords()
                For Each PageData As PdfPageData In PdfTextList
                    ' Skips only pages that have neither text nor annotations, so a page with
                    ' annotations alone is still searched.
                    If Not (String.IsNullOrWhiteSpace(PageData.Text) AndAlso
                            (PageData.Annotations Is Nothing OrElse
                             PageData.Annotations.Count <= 0)) Then
                        Dim Content As String = PageData.Text

                        ' Records whether any page had a real text layer. Later this decides
                        ' whether the Google Cloud Vision pass runs, because that pass is reserved
                        ' for PDFs with no text at all.
                        If Not OperationFound Then
                            If Not String.IsNullOrWhiteSpace(Content) Then
                                OperationFound = True
                            End If
                        End If

                        ' Annotation strings are appended one per line after the page text, so
                        ' numbers written only in annotations are found as well.
                        If (Not PageData.Annotations Is Nothing AndAlso
                            PageData.Annotations.Count > 0) Then
                            For Each item In PageData.Annotations
                                If Not String.IsNullOrWhiteSpace(item) Then
                                    If Not String.IsNullOrWhiteSpace(Content) Then
                                        Content &= ControlChars.Lf
                                    End If
                                    Content &= item
                                End If
                            Next
                        End If

                        ' Keywords are tried in list order and only the first one that yields a
                        ' number is kept, so built-in keywords such as "OCNH" win over shorter
                        ' ones like "OC" and over file-added ones.
                        For Each Keyword As String In KeyWordList
                            Dim AccountNumber As String = FindOCNHByKeyWord(Content, Keyword, Margin)
                            If Not String.IsNullOrWhiteSpace(AccountNumber) Then
                                AccountNumberList.Add(AccountNumber)
                                Exit For
                            End If
                        Next

                        ' The regex scan runs even after a keyword hit and may add more numbers.
                        ' As soon as this page has produced anything, the remaining pages are not
                        ' read.
                        AccountNumberList.AddRange(FindOCNH(Content))
                        If Not AccountNumberList Is Nothing AndAlso
                       AccountNumberList.Count > 0 Then
                            Exit For
                        End If
                    End If
                Next

                If AccountNumberList Is Nothing OrElse
                   AccountNumberList.Count <= 0 Then
                    ' OCR fallback in up to three stages, each only if the previous ones found
                    ' nothing: embedded images with IronOcr, rendered pages with IronOcr, and
                    ' rendered pages with Google Cloud Vision.
                    If IsEnabledPdfSearchTextInImages() Then
                        If AccountNumberList Is Nothing Then
                            AccountNumberList = New List(Of String)
                        End If

                        Dim ImageList As List(Of System.Drawing.Image)

                        Try
                            ImageList = LORVAVEX.PDFREADER.PdfReader.GetPdfImages(PdfPath)
                        Catch
                            ImageList = CLS_PdfReader.GetPdfImages(PdfPath)
                        End Try

                        Dim AccountNumbers As List(Of String)

                        Try
                            ' OCR errors are swallowed so the next stage can still run.
                            AccountNumbers = FindOCNHInImages(ImageList, Margin, OcrGeneral.OcrType.IronOcr)
                            If Not AccountNumbers Is Nothing AndAlso
                           AccountNumbers.Count > 0 Then
                                AccountNumberList.AddRange(AccountNumbers)
                            End If
                        Catch
                        End Try

                        'Libera los elementos de la lista de imágenes
                        ClearListOfImages(ImageList)

                        If AccountNumberList.Count <= 0 Then
                            ' Rendering is outside any local Try, so a failure here aborts the
                            ' whole method with the "PdfGetPurchaseOrder:" prefix.
                            ImageList = CLS_PdfReader.GetPdfPagesAsImages(PdfPath)

                            Try
                                AccountNumbers = FindOCNHInImages(ImageList, Margin, OcrGeneral.OcrType.IronOcr)
                                If Not AccountNumbers Is Nothing AndAlso
                           AccountNumbers.Count > 0 Then
                                    AccountNumberList.AddRange(AccountNumbers)
                                End If
                            Catch
                            End Try

                            ' Example: a scanned PDF with no text layer leaves OperationFound
                            ' False. If IronOcr finds nothing on the rendered pages, Google Cloud
                            ' Vision is tried on the same images before they are released.
                            If Not OperationFound AndAlso
                                AccountNumberList.Count <= 0 Then
                                Try
                                    AccountNumbers = FindOCNHInImages(ImageList, Margin, OcrGeneral.OcrType.GoogleCloudVision)
                                    If Not AccountNumbers Is Nothing AndAlso
                           AccountNumbers.Count > 0 Then
                                        AccountNumberList.AddRange(AccountNumbers)
                                    End If
                                Catch
                                End Try
                            End If

                            'Libera los elementos de la lista de imágenes
                            ClearListOfImages(ImageList)
                        End If
                    End If
                End If
            End If

            ' Rebuilds the list in place, dropping blanks and repeats while keeping first-seen
            ' order. A number found both by keyword and by regex therefore appears once.
            If Not AccountNumberList Is Nothing Then
                Dim Lista As New List(Of String)
                Lista.AddRange(AccountNumberList)
                AccountNumberList.Clear()

                For Each item As String In Lista
                    If Not String.IsNullOrWhiteSpace(item) AndAlso
               Not AccountNumberList.Contains(item) Then
                        AccountNumberList.Add(item)
                    End If
                Next
            End If

            Return AccountNumberList
        Catch ex As Exception
            Throw New Exception(String.Format("PdfGetPurchaseOrder: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Disposes every non-null image and empties the list. Callers must not touch the images
    ''' afterwards. Null or empty lists and disposal errors are ignored.
    ''' </summary>
    Private Sub ClearListOfImages(ImageList As List(Of System.Drawing.Image))
        Try
            If ImageList IsNot Nothing AndAlso
   ImageList.Count > 0 Then

                For Each Image As System.Drawing.Image In ImageList
                    If Image IsNot Nothing Then
                        Image.Dispose()
                    End If
                Next
                ImageList.Clear()
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' OCRs images in order and stops at the first image whose text yields any number. An OcrType
    ''' other than the two handled leaves Content empty, so that image is skipped. Errors end the
    ''' scan and return whatever was collected so far.
    ''' </summary>
    Private Function FindOCNHInImages(Images As List(Of System.Drawing.Image), Margin As Integer, OcrType As OcrGeneral.OcrType)
        Dim AccountNumbers As New List(Of String)

        If Images IsNot Nothing AndAlso
       Images.Count > 0 Then
            Try
                Dim KeyWordList As List(Of String) = GetNHKeyWords()

                For i As Integer = 0 To Images.Count - 1
                    Dim Content As String = String.Empty

                    Select Case OcrType
                        Case LORVAVEX.OCR.OcrGeneral.OcrType.IronOcr
                            Content = LORVAVEX.OCR.Iron_ocr.GetText(Images(i), True)
                        Case LORVAVEX.OCR.OcrGeneral.OcrType.GoogleCloudVision
                            Content = LORVAVEX.OCR.Google_vision.GetText(Images(i))
                    End Select

                    If (Not String.IsNullOrWhiteSpace(Content)) Then
                        For Each Keyword As String In KeyWordList
                            ' Uses the two-argument overload, so OCR keyword hits must be exactly
                            ' 10 digits; the Margin parameter is not applied here.
                            Dim AccountNumber As String = FindOCNHByKeyWord(Content, Keyword)
                            If Not String.IsNullOrWhiteSpace(AccountNumber) Then
                                AccountNumbers.Add(AccountNumber)
                                Exit For
                            End If
                        Next

                        AccountNumbers.AddRange(FindOCNH(Content))
                        If Not AccountNumbers Is Nothing AndAlso
                       AccountNumbers.Count > 0 Then
                            Exit For
                        End If
                    End If
                Next
            Catch ex As Exception
                Try
                    ' The error is appended to LOG.txt in the current directory only if that file
                    ' already exists. Logging failures are ignored.
                    If File.Exists("LOG.txt") Then
                        File.AppendAllText("LOG.txt", $"FindOCNHInImages: {ex.Message}. {ControlChars.Lf}")
                    End If
                Catch
                End Try
            End Try
        End If

        Return AccountNumbers
    End Function

    ''' <summary>
    ''' Returns the built-in keywords followed by any extra ones from OCNH_KEYWORDS.txt. File
    ''' entries are trimmed and uppercased, and blanks and duplicates are skipped. If the file is
    ''' missing or unreadable, only the built-in list is returned.
    ''' </summary>
    Private Function GetNHKeyWords() As List(Of String)
        Dim RtnValue As New List(Of String)(New String() {"OCNH", "NHOC", "NH=", "OC", "OC.", "O.C.",
                                                          "PEDIDO", "PEDIDO NUMERO", "PEDIDO NÚMERO", "NUMERO DE PEDIDO", "NÚMERO DE PEDIDO",
                                                          "PEDIDO NO", "PEDIDO NO.", "PEDIDONUMERO", "PEDIDONÚMERO", "ORDEN", "ORDEN DE COMPRA",
                                                          "ORDEN COMPRA", "ORDENCOMPRA"})
        Try
            Dim FileName As String = "OCNH_KEYWORDS.txt"
            ' The relative name resolves against the process's current directory.
            If File.Exists(FileName) Then
                Dim Lines As String() = File.ReadAllLines(FileName)
                For Each line As String In Lines
                    If Not String.IsNullOrWhiteSpace(line) AndAlso
       Not RtnValue.Contains(line.Trim.ToUpper) Then
                        RtnValue.Add(line.Trim.ToUpper)
                    End If
                Next
            End If
        Catch
        End Try

        Return RtnValue
    End Function

    ''' <summary>
    ''' Looks only at the first occurrence of KeyWord. KeyWord is compared as given against
    ''' uppercased content, and spaces are not collapsed. The allowed separators are space, '=', '-'
    ''' and line feed (no ':'). The result must be exactly 10 digits or is empty. Errors are shown
    ''' in a message box instead of being thrown.
    ''' </summary>
    Public Function FindOCNHByKeyWord_OLD(Content As String, KeyWord As String) As String
        Dim AccountNumber As String = String.Empty
        Try
            Dim KeyWordIndex As Integer = Content.ToUpper.IndexOf(KeyWord)
            If KeyWordIndex >= 0 Then
                KeyWordIndex += KeyWord.Length
                Dim AllowedChars As New List(Of String)(New String() {" ", "=", "-", ControlChars.Lf, vbCrLf})

                For i As Integer = KeyWordIndex To Content.Length - 1
                    Dim Letter As Char = Content(i)

                    If IsNumeric(Letter) Then
                        If String.IsNullOrWhiteSpace(AccountNumber) AndAlso Letter = "0" Then
                            Continue For
                        End If

                        AccountNumber &= CStr(Letter)
                    Else
                        If AccountNumber.Length >= 10 OrElse
           Not AllowedChars.Contains(CStr(Letter)) Then
                            Exit For
                        End If
                    End If

                    If AccountNumber.Length = 2 Then
                        If AccountNumber.Substring(0, 2) <> "45" AndAlso
           AccountNumber.Substring(0, 1) <> "8" Then
                            Exit For
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            Windows.Forms.MessageBox.Show(ex.Message)
        End Try

        If AccountNumber.Length <> 10 Then
            AccountNumber = String.Empty
        End If

        Return AccountNumber
    End Function

    Public Function FindOCNHByKeyWord(Content As String, KeyWord As String) As String
        ' Margin 0 means only numbers of exactly 10 digits are accepted.
        Return FindOCNHByKeyWord(Content, KeyWord, 0)
    End Function

    ''' <summary>
    ''' Searches every occurrence of KeyWord, ignoring case and spaces, and returns the first number
    ''' after it that passes the rules, or an empty string. Leading zeros are dropped, and digits may
    ''' be split by a space, '=', '-', ':' or a line break. The number must start with 45 or 8. Example:
    ''' "OC: 0045-00123456" gives "4500123456".
    ''' </summary>
    Public Function FindOCNHByKeyWord(Content As String, KeyWord As String, Margin As Integer) As String
        Dim AccountNumber As String = String.Empty
        Try
            ' Keeps a space or line feed only when it sits between two digits. Elsewhere it is
            ' dropped, which joins multi-word keywords in the text ("ORDEN DE COMPRA" becomes
            ' "ORDENDECOMPRA") to match the space-stripped keyword. Example: "450012345 6" keeps
            ' its space, and the scan below reads it as "4500123456". Carriage returns never match
            ' this list, so they are always kept.
            Dim sbDoubleCheck As New StringBuilder
            Dim CheckChars As New List(Of String)(New String() {" ", ControlChars.Lf, vbCrLf})
            Dim OriginalContent As String = Content
            For i As Integer = 0 To OriginalContent.Length - 1
                Dim Letter As String = CStr(OriginalContent(i))
                Dim ValBef As String = String.Empty
                Dim ValAft As String = String.Empty

                Try
                    If CheckChars.Contains(Letter) Then
                        ' At the first or last character the neighbour lookup throws, the
                        ' exception is ignored, and the character is kept.
                        ValBef = CStr(OriginalContent(i - 1))
                        ValAft = CStr(OriginalContent(i + 1))
                        If Not IsNumeric(ValBef) OrElse
           Not IsNumeric(ValAft) Then
                            Continue For
                        End If
                    End If
                Catch
                End Try

                sbDoubleCheck.Append(Letter)
            Next

            Content = sbDoubleCheck.ToString
            Dim AllowedChars As New List(Of String)(New String() {" ", "=", "-", ":", ControlChars.Lf, ControlChars.Cr, vbCrLf})
            Dim KeyWordIndex As Integer = 0
            Dim SearchKeyWord As String = KeyWord.Replace(" ", String.Empty)

            While KeyWordIndex >= 0
                ' Each pass searches what is left after the previous keyword match, so a rejected
                ' occurrence moves on to the next one. Example with keyword "OC": "OCNH X OC
                ' 4500123456" becomes "OCNHXOC4500123456". The first "OC" is followed by 'N' and
                ' yields nothing; the second yields "4500123456". The loop ends when no occurrence
                ' remains.
                KeyWordIndex = Content.ToUpper.IndexOf(SearchKeyWord.ToUpper)
                If KeyWordIndex >= 0 Then
                    Content = Content.ToString.Substring(KeyWordIndex + SearchKeyWord.Length)

                    For i As Integer = 0 To Content.Length - 1
                        Dim Letter As Char = Content(i)

                        If IsNumeric(Letter) Then
                            ' Leading zeros are skipped, so "0045..." starts counting at the 4.
                            If String.IsNullOrWhiteSpace(AccountNumber) AndAlso
               Letter = "0" Then
                                Continue For
                            End If

                            AccountNumber &= CStr(Letter)
                        Else
                            ' A separator ends the number once it has 10 or more digits. Any other
                            ' non-digit ends it at once, even before the first digit, so text
                            ' between the keyword and the number defeats the match.
                            If AccountNumber.Length >= 10 OrElse
               Not AllowedChars.Contains(CStr(Letter)) Then
                                Exit For
                            End If
                        End If

                        ' The prefix is checked when the second digit arrives: "45" or a leading
                        ' "8" continues, anything else (for example "47") stops the scan and the
                        ' attempt is rejected below.
                        If AccountNumber.Length = 2 Then
                            If AccountNumber <> "45" AndAlso
               CStr(AccountNumber.First) <> "8" Then
                                Exit For
                            End If
                        End If
                    Next

                    ' With Margin 2, lengths 8 to 12 are accepted. Digits keep accumulating while
                    ' they are contiguous, so "45001234567" passes with Margin 1 but is rejected
                    ' with Margin 0.
                    If Margin = 0 Then
                        If AccountNumber.Length = 10 Then
                            Exit While
                        Else
                            AccountNumber = String.Empty
                        End If
                    Else
                        If AccountNumber.Length >= (10 - Margin) AndAlso
           AccountNumber.Length <= (10 + Margin) Then
                            Exit While
                        Else
                            AccountNumber = String.Empty
                        End If
                    End If
                End If
            End While
        Catch ex As Exception
            Throw New Exception(String.Format("FindOCNHByKeyWord: {0}", ex.Message))
        End Try

        Return AccountNumber
    End Function

    ''' <summary>
    ''' Extracts standalone 10-digit tokens starting with 45 or 8 from free text, without needing a
    ''' keyword. Currency and percentage values are excluded. Errors go to the console and the
    ''' numbers gathered so far are returned; for null Content that is an empty list.
    ''' </summary>
    Public Function FindOCNH(Content As String) As List(Of String)
        Dim AccountNumbers As New List(Of String)
        Try
            ' Turns every run of characters other than digits, '$', '%', '.' and ',' into a space.
            ' Symbols stay attached to their numbers, so amounts can still be recognised.
            Dim NumbersRegex As Regex = New Regex("[^0-9$%.,]+")
            Dim ListaTemp As String = NumbersRegex.Replace(Content, " ")
            ListaTemp = ListaTemp.Replace("$$", String.Empty)
            ListaTemp = ListaTemp.Replace("%%", String.Empty)
            ListaTemp = ListaTemp.Replace("..", String.Empty)
            ListaTemp = ListaTemp.Replace(",,", String.Empty)
            Dim PrevItem As String = String.Empty

            For Each Item As String In ListaTemp.Split(New String() {" "}, StringSplitOptions.RemoveEmptyEntries)
                ' Only tokens longer than 10 lose a single trailing or leading '.' or ','.
                ' Example: "4500123456." (11 characters) becomes "4500123456". A 10-character
                ' "450012345." still contains a dot and is rejected.
                If Item.Length > 10 Then
                    If Item.Contains(".") Then
                        If Item.IndexOf(".") = Item.Length - 1 Then
                            Item = Item.Remove(Item.Length - 1, 1)
                        End If

                        If Item.IndexOf(".") = 0 Then
                            Item = Item.Remove(0, 1)
                        End If
                    End If

                    If Item.Contains(",") Then
                        If Item.IndexOf(",") = Item.Length - 1 Then
                            Item = Item.Remove(Item.Length - 1, 1)
                        End If

                        If Item.IndexOf(",") = 0 Then
                            Item = Item.Remove(0, 1)
                        End If
                    End If
                End If

                ' A token that still contains '$', '%', '.' or ',', or that follows a lone "$"
                ' token, is treated as an amount. Example: "$ 4500123456" is rejected, while "OC
                ' 4500123456" is accepted.
                If Not Item.Contains("$") AndAlso
                  Not Item.Contains("%") AndAlso
                  Not Item.Contains(".") AndAlso
                  Not Item.Contains(",") AndAlso
                  PrevItem <> "$" AndAlso
                  Item.Length = 10 Then
                    If Item.Substring(0, 2) = "45" OrElse
                    Item.Substring(0, 1) = "8" Then

                        If Not AccountNumbers.Contains(Item) Then
                            AccountNumbers.Add(Item)
                        End If
                    End If
                End If

                PrevItem = Item
            Next
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try

        Return AccountNumbers
    End Function

    ''' <summary>
    ''' Extracts the text of all pages with iTextSharp and tests, ignoring case and outer spaces,
    ''' whether RazonSocial occurs in it as a plain substring. Line breaks and spacing inside the
    ''' name must therefore match the extracted text. A blank RazonSocial raises an error.
    ''' </summary>
    Public Function PdfContainRazonSocial(PdfPath As String, RazonSocial As String) As Boolean
        Dim RtnValue As Boolean
        Dim PDFText As iTextSharp.text.pdf.PdfReader = Nothing

        Try
            If String.IsNullOrWhiteSpace(RazonSocial) Then
                Throw New Exception("No se recibió la Razón Social.")
            End If

            PDFText = New iTextSharp.text.pdf.PdfReader(PdfPath)
            Dim Text As String = String.Empty

            ' iTextSharp page numbers start at 1. The CRLF separator is added only after some text
            ' has accumulated, so leading blank pages add nothing.
            For i As Integer = 1 To PDFText.NumberOfPages
                If Not String.IsNullOrWhiteSpace(Text) Then
                    Text &= vbCrLf
                End If
                Text &= iTextSharp.text.pdf.parser.PdfTextExtractor.GetTextFromPage(PDFText, i)
            Next

            Text = Text.Trim.ToUpper
            RtnValue = Text.Contains(RazonSocial.Trim.ToUpper)
        Catch ex As Exception
            Throw New Exception($"PdfContainRazonSocial: {ex.Message}")
        Finally
            ' Closing in Finally releases the reader whether extraction succeeded or threw.
            If Not PDFText Is Nothing Then
                PDFText.Close()
                PDFText.Dispose()
            End If
        End Try

        Return RtnValue
    End Function

    ''' <summary>
    ''' Does nothing unless NH internal validation is enabled and ComprobanteInfo is set. The row
    ''' object itself is modified, not replaced, but NUM_DOC ends up with its previous value.
    ''' </summary>
    Public Sub NH_Revalidate(ComprobanteInfo As CLS_ComprobanteInfo, ByRef CfdRow As DataRow)
        Try
            If IsEnabledValInternaNH() AndAlso
               ComprobanteInfo IsNot Nothing Then
                Dim PrevNumDoc As Object

                If CfdRow IsNot Nothing AndAlso
                   CfdRow.Table.Columns.Contains("CfdFileName") Then
                    ' Example: CfdFileName "C:\in\A1.xml" gives "C:\in\A1.pdf", the same folder
                    ' and base name with a .pdf extension.
                    Dim PdfFile As String = String.Format("{0}.pdf", Path.Combine(Path.GetDirectoryName(CfdRow("CfdFileName").ToString),
                                                                                  Path.GetFileNameWithoutExtension(CfdRow("CfdFileName").ToString)))
                    If Not String.IsNullOrEmpty(PdfFile) AndAlso
                       File.Exists(PdfFile) Then
                        Dim FileAttachment As New CLS_FileFieldAttachmentBAL With {.ConnectionString = ConnectionString}
                        With ComprobanteInfo
                            ' The existing "PDFFile" attachment of the operation is deleted first,
                            ' then the PDF is uploaded with the current user's initials.
                            FileAttachment.DeleteFile(.OperationBookId, "E", .OperationId, "PDFFile")
                            FileAttachment.UploadFile(.OperationBookId, "E", .OperationId, "PDFFile", LORVAVEX.PROCNASA.[GLOBAL].gUsuario.Iniciales, PdfFile)
                        End With
                    End If
                End If

                ' ValInternaNH reads the document number from NUM_DOC, so the comprobante Id is
                ' placed there for the call only. The Finally block restores the previous value
                ' even if validation throws. A null CfdRow fails here.
                PrevNumDoc = CfdRow("NUM_DOC")
                CfdRow("NUM_DOC") = ComprobanteInfo.Id
                Try
                    ValInternaNH(CfdRow)
                Finally
                    CfdRow("NUM_DOC") = PrevNumDoc
                End Try
            End If
        Catch
            Throw
        End Try
    End Sub

End Class

''' <summary>
''' Exception type that carries only a message.
''' </summary>
Public Class XSLTException
    Inherits Exception

    Public Sub New(Message As String)
        MyBase.New(Message)
    End Sub
End Class
End Namespace
