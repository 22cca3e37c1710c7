' Finds purchase-order-like numbers in an invoice PDF and re-runs the internal number validation
' for a stored invoice. PdfGetAccountNumbers drives the search: it extracts page text and
' annotations, tries each keyword from GetNHKeyWords through FindOCNHByKeyWord, then scans the
' whole text with FindOCNH. Only when that finds nothing does it fall back to OCR over embedded
' images and rendered pages through FindOCNHInImages. Candidates are ten-digit numbers starting
' with 45 or 8, with an optional length margin on keyword matches. PdfContainRazonSocial checks a
' PDF for a company name, and NH_Revalidate re-attaches the invoice PDF before calling
' ValInternaNH.
Imports itextsharp.text.pdf
Imports itextsharp.text.pdf.parser

Imports System.Drawing
Imports System.IO
Imports System.Text.RegularExpressions

Imports CFDLib
Imports CFDLibSerializer

Imports MINETRA.CFDICommon
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Comercio.BusinessLayer


Namespace BusinessLayer.Interfaces
Partial Public Class CLS_ImportCFDBALVilla

#Region "Buscar NH en PDF's"

    ''' <summary>
    ''' Returns the distinct candidate numbers of the PDF, or an empty list when none is found;
    ''' Margin widens keyword matches to 10 ± Margin digits. Every failure, including extraction
    ''' errors tagged FILES_ERROR, is rethrown wrapped with the method's prefix.
    ''' </summary>
    Public Function PdfGetAccountNumbers(PdfPath As String, Margin As Integer) As List(Of String)
        Try
            Dim result As New List(Of String)
            Dim HayTexto As Boolean = False

            Dim PdfInfo As List(Of LORVAVEX.PDFREADER.PdfPageData)
            Try
                ' The PDFREADER library is tried first and CLS_PdfReader only when it throws; if
                ' both throw, the error surfaces as FILES_ERROR.
                Try
                    PdfInfo = LORVAVEX.PDFREADER.PdfReader.GetPdfText(PdfPath)
                Catch ex As Exception
                    PdfInfo = CLS_PdfReader.GetPdfText(PdfPath)
                End Try
            Catch ex As Exception
                Throw New Exception(String.Format("FILES_ERROR: {0}", ex.Message))
            End Try

            If PdfInfo IsNot Nothing AndAlso PdfInfo.Count > 0 Then
                Dim KeyWords As List(Of String) = GetNHKeyWords()

                For Each Pagina As LORVAVEX.PDFREADER.PdfPageData In PdfInfo

                    ' A page is searched when it has text or annotations; pages with neither are
                    ' skipped.
                    If Not String.IsNullOrWhiteSpace(Pagina.Text) OrElse (Pagina.Annotations IsNot Nothing AndAlso Pagina.Annotations.Count > 0) Then
                        Dim Texto As String = Pagina.Text

                        ' HayTexto records whether any page had extractable text; it later decides
                        ' whether the last OCR pass, with Google Vision, runs.
                        If Not HayTexto AndAlso Not String.IsNullOrWhiteSpace(Texto) Then
                            HayTexto = True
                        End If

                        'Check annotations
                        If Pagina.Annotations IsNot Nothing AndAlso Pagina.Annotations.Count > 0 Then
                            ' Annotation texts are appended on new lines so numbers written in
                            ' comments or stamps on the page are searched like body text.
                            For Each Annotation As String In Pagina.Annotations
                                If Not String.IsNullOrWhiteSpace(Annotation) Then
                                    If Not String.IsNullOrWhiteSpace(Texto) Then Texto &= vbLf
                                    Texto &= Annotation
                                End If
                            Next
                        End If

                        'Si se encontro algún NH por KeyWord, agregar y detener la búsqueda
                        For Each KeyWord As String In KeyWords
                            ' Keywords are tried in GetNHKeyWords order and only the first one
                            ' that yields a number counts for the page, so built-in keywords take
                            ' precedence over those from the file.
                            Dim OCNH As String = FindOCNHByKeyWord(Texto, KeyWord, Margin)
                            If Not String.IsNullOrWhiteSpace(OCNH) Then
                                result.Add(OCNH)
                                Exit For
                            End If
                        Next

                        'Buscar número de cuenta inverso:
                        Dim ListNH As List(Of String) = FindOCNH(Texto)
                        ' The keyword-free scan runs as well, so one page can add several numbers,
                        ' including one already found by keyword; the final pass removes the
                        ' repeats.
                        result.AddRange(ListNH)

                        ' The search stops at the first page that produced anything; later pages
                        ' are not read.
                        If result IsNot Nothing AndAlso result.Count > 0 Then Exit For
                    End If
                Next

                ' The OCR fallbacks run only when no page text produced a number and
                ' IsEnabledPdfSearchTextInImages allows it.
                If result Is Nothing OrElse result.Count <= 0 Then

                    'Buscar en imagenes sólo si está habilitado
                    If IsEnabledPdfSearchTextInImages() Then

                        If result Is Nothing Then result = New List(Of String)

                        'Extraer imagenes del PDF (Primero nuevo método y si falla, probar con el anterior)
                        Dim ImagesList As List(Of Image)
                        ' Embedded images are tried first, through CLS_PdfReader when the
                        ' PDFREADER library throws; an error from that second reader goes to the
                        ' outer handler and ends the method.
                        Try
                            ImagesList = LORVAVEX.PDFREADER.PdfReader.GetPdfImages(PdfPath)
                        Catch ex As Exception
                            ImagesList = CLS_PdfReader.GetPdfImages(PdfPath)
                        End Try

                        Dim ListOfFoodTicket As List(Of String)

                        'Buscar en imagenes
                        Try
                            ' OCR errors are swallowed, so a failing engine leaves the result
                            ' empty and lets the next fallback run.
                            ListOfFoodTicket = Me.FindOCNHInImages(ImagesList, Margin, LORVAVEX.OCR.OcrGeneral.OcrType.IronOcr)
                            If ListOfFoodTicket IsNot Nothing AndAlso ListOfFoodTicket.Count > 0 Then
                                result.AddRange(ListOfFoodTicket)
                            End If
                        Catch
                        End Try
                        ' The images are disposed before the variable is reused for the rendered
                        ' pages.
                        Me.ClearListOfImages(ImagesList)

                        If result.Count <= 0 Then
                            'Render PDF a imagenes primera vez
                            ImagesList = CLS_PdfReader.GetPdfPagesAsImages(PdfPath)

                            Try
                                ListOfFoodTicket = Me.FindOCNHInImages(ImagesList, Margin, LORVAVEX.OCR.OcrGeneral.OcrType.IronOcr)
                                If ListOfFoodTicket IsNot Nothing AndAlso ListOfFoodTicket.Count > 0 Then
                                    result.AddRange(ListOfFoodTicket)
                                End If
                            Catch
                            End Try

                            ' Google Vision is the last resort, used only when no page had any
                            ' text and IronOcr found nothing on the rendered pages.
                            If Not HayTexto AndAlso result.Count <= 0 Then
                                Try
                                    ListOfFoodTicket = Me.FindOCNHInImages(ImagesList, Margin, LORVAVEX.OCR.OcrGeneral.OcrType.GoogleVision)
                                    If ListOfFoodTicket IsNot Nothing AndAlso ListOfFoodTicket.Count > 0 Then
                                        result.AddRange(ListOfFoodTicket)
                                    End If
                                Catch
                                End Try
                            End If

                            Me.ClearListOfImages(ImagesList)
                        End If
                    End If
                End If
            End If

            'Evitar duplicados
            If result IsNot Nothing Then
                ' Copies the list, clears it and re-adds the entries in their first order,
                ' dropping blanks and exact repeats.
                Dim ListNH As New List(Of String)
                ListNH.AddRange(result)

                result.Clear()
                For Each NH As String In ListNH
                    If Not String.IsNullOrWhiteSpace(NH) AndAlso Not result.Contains(NH) Then
                        result.Add(NH)
                    End If
                Next
            End If

            Return result
        Catch ex As Exception
            Throw New Exception(String.Format("PdfGetPurchaseOrder: {0}", ex.Message))
        End Try
    End Function
    ''' <summary>
    ''' Disposes every image and empties the list so bitmaps from the OCR passes are released; any
    ''' error is ignored.
    ''' </summary>
    Private Sub ClearListOfImages(ImageList As List(Of Image))
        Try
            If ImageList IsNot Nothing AndAlso ImageList.Count > 0 Then
                For Each Imagen As Image In ImageList
                    If Imagen IsNot Nothing Then
                        Imagen.Dispose()
                    End If
                Next
                ImageList.Clear()
            End If

        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Runs the chosen OCR engine on each image in order and applies the same keyword-then-scan
    ''' search as for page text, stopping at the first image that yields a number. Keyword matches
    ''' here use the two-argument overload, so they need exactly ten digits. An error stops the loop
    ''' and keeps what was found; it is appended to LOG.txt only if that file already exists in the
    ''' working directory. The result is a List(Of String) typed as Object.
    ''' </summary>
    Private Function FindOCNHInImages(Images As List(Of Image), Margin As Integer, OcrType As LORVAVEX.OCR.OcrGeneral.OcrType) As Object
        Dim Result As New List(Of String)

        If Images IsNot Nothing AndAlso Images.Count > 0 Then
            Try

                Dim KeyWords As List(Of String) = GetNHKeyWords()

                For iImage As Integer = 0 To Images.Count - 1

                    Dim TextoPdf As String = String.Empty
                    Select Case OcrType
                        Case LORVAVEX.OCR.OcrGeneral.OcrType.IronOcr
                            TextoPdf = CStr(LORVAVEX.OCR.Iron_ocr.GetText(Images(iImage), True))
                        Case LORVAVEX.OCR.OcrGeneral.OcrType.GoogleVision
                            TextoPdf = LORVAVEX.OCR.Google_vision.GetText(Images(iImage))
                    End Select

                    If Not String.IsNullOrWhiteSpace(TextoPdf) Then

                        'Si se encontro algún NH por KeyWord, agregar y detener la búsqueda
                        For Each KeyWord As String In KeyWords
                            Dim OCNH As String = FindOCNHByKeyWord(TextoPdf, KeyWord)
                            If Not String.IsNullOrWhiteSpace(OCNH) Then
                                Result.Add(OCNH)
                                Exit For
                            End If
                        Next

                        'Buscar número de cuenta inverso:
                        Dim ListNH As List(Of String) = FindOCNH(TextoPdf)
                        Result.AddRange(ListNH)

                        If Result IsNot Nothing AndAlso Result.Count > 0 Then Exit For
                    End If
                Next

            Catch ex As Exception
                Try
                    If File.Exists("LOG.txt") Then
                        File.AppendAllText("LOG.txt", String.Format("FindOCNHInImages: {0}. {1}", ex.Message, vbLf))
                    End If
                Catch
                End Try
            End Try
        End If

        Return Result
    End Function
    ''' <summary>
    ''' Built-in keywords come first, in search order; lines of OCNH_KEYWORDS.txt in the working
    ''' directory are added trimmed and upper-cased, skipping blanks and entries already present. A
    ''' missing or unreadable file leaves only the built-in list.
    ''' </summary>
    Private Function GetNHKeyWords() As List(Of String)
        'Keywords de búsqueda
        Dim KeyWords As List(Of String) = New String() _
        {"OCNH", "NHOC", "NH=", "OC", "OC.", "O.C.",
        "PEDIDO", "PEDIDO NUMERO", "PEDIDO NÚMERO", "NUMERO DE PEDIDO", "NÚMERO DE PEDIDO", "PEDIDO NO", "PEDIDO NO.", "PEDIDONUMERO", "PEDIDONÚMERO",
        "ORDEN", "ORDEN DE COMPRA", "ORDEN COMPRA", "ORDENCOMPRA"
        }.ToList

        'KeyWords desde archivo
        Try
            Dim FILE_NAME As String = "OCNH_KEYWORDS.txt"
            If File.Exists(FILE_NAME) Then
                Dim FileLines() As String = File.ReadAllLines(FILE_NAME)
                For Each Linea As String In FileLines
                    If Not String.IsNullOrWhiteSpace(Linea) AndAlso Not KeyWords.Contains(Linea.Trim.ToUpper) Then
                        KeyWords.Add(Linea.Trim.ToUpper)
                    End If
                Next
            End If
        Catch
        End Try

        Return KeyWords
    End Function

    ''' <summary>
    ''' Looks only at the first occurrence of the keyword, which must already be upper case since
    ''' only Content is upper-cased; it accepts exactly ten digits and shows any error in a message
    ''' box instead of throwing.
    ''' </summary>
    Public Function FindOCNHByKeyWord_OLD(Content As String, KeyWord As String) As String
        Dim Result As String = String.Empty
        Try

            Dim Index As Integer = Content.ToUpper.IndexOf(KeyWord)
            If Index >= 0 Then
                Index += KeyWord.Length

                Dim InvalidChars() As String = {" ", "=", "-", vbLf, vbCrLf}
                For iChar As Integer = Index To Content.Length - 1
                    Dim CharValue As Char = Content.Chars(iChar)

                    If IsNumeric(CharValue) Then
                        If String.IsNullOrWhiteSpace(Result) AndAlso CharValue = "0" Then
                            Continue For
                        Else
                            Result &= CharValue
                        End If

                    ElseIf Result.Length < 10 AndAlso InvalidChars.Contains(CharValue) Then
                        Continue For
                    Else
                        Exit For
                    End If

                    If Result.Length = 2 AndAlso (Result.Substring(0, 2) <> "45" AndAlso Result.Substring(0, 1) <> "8") Then
                        Exit For
                    End If
                Next
            End If

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try

        'Debe iniciar con 8 o 45 y tener 10 dígitos.
        If Result.Length <> 10 Then Result = String.Empty

        Return Result
    End Function
    ''' <summary>
    ''' Margin 0 means the number must have exactly ten digits.
    ''' </summary>
    Public Function FindOCNHByKeyWord(Content As String, KeyWord As String) As String
        Return FindOCNHByKeyWord(Content, KeyWord, 0)
    End Function
    ''' <summary>
    ''' Returns the first number after any occurrence of KeyWord that passes the digit rules, or an
    ''' empty string. Example: "Orden de compra: 4500123456" becomes "Ordendecompra:4500123456", the
    ''' keyword "ORDEN DE COMPRA" is searched as "ORDENDECOMPRA", the ":" is skipped and
    ''' "4500123456" is returned.
    ''' </summary>
    Public Function FindOCNHByKeyWord(Content As String, KeyWord As String, Margin As Integer) As String
        Dim Result As String = String.Empty
        Try

            'Regresar FindOCNHByKeyWord para reconsiderar resultado anteriores al desarrollo de OCR Data Improver
            'Implementacion de OCR Data Improver: Buscar y Remover saltos de linea (LF y CRLF). En estos casos, el texto empezará con espacios en blanco
            Dim FixedContent As New System.Text.StringBuilder
            Dim InvalidCharsOnEndOrBegin() As String = {" ", vbLf, vbCrLf}
            ' First pass: spaces and line feeds are dropped unless they sit between two digits, so
            ' words split across lines join up while digit groups such as "45 00" stay apart. At
            ' the first and last position the neighbour lookup throws, the empty Catch swallows it
            ' and the character is kept.
            For iChar As Integer = 0 To Content.Length - 1
                Dim FixedChar As String = Content(iChar)
                Dim Char2Append As String = FixedChar
                Dim PrevChar As String = String.Empty
                Dim NextChar As String = String.Empty
                Try
                    If InvalidCharsOnEndOrBegin.Contains(FixedChar) Then
                        PrevChar = Content(iChar - 1)
                        NextChar = Content(iChar + 1)

                        'Si no es la única cadena en la línea entonces sigue el flujo actual
                        If Not (IsNumeric(PrevChar) AndAlso IsNumeric(NextChar)) Then Continue For
                    End If
                Catch
                End Try

                FixedContent.Append(Char2Append)
            Next

            'Reconstruir content
            Content = FixedContent.ToString

            Dim InvalidChars() As String = {" ", "=", "-", ":", vbLf, vbCr, vbCrLf}

            'Incluir búsqueda de todos los KeyWords
            Dim Index As Integer = 0
            ' Each found keyword cuts Content to the text after it, so the next IndexOf finds the
            ' following occurrence; the loop ends when no occurrence is left or a number is
            ' accepted.
            While Index >= 0
                'Buscar KeyWord desde donde esta localizada la última posición de la keyword encontrada
                Index = Content.ToUpper.IndexOf(KeyWord.Replace(" ", String.Empty).ToUpper)
                If Index >= 0 Then
                    Content = Content.ToString.Substring(Index + KeyWord.Replace(" ", String.Empty).Length)

                    ' Leading zeros are dropped, and spaces, '=', '-', ':' and line breaks are
                    ' skipped while fewer than ten digits are collected, so "45 00123456" still
                    ' gives 4500123456; any other character ends the number. Once ten digits are
                    ' collected a separator ends it too, so "4500123456 7" gives 4500123456.
                    For iChar As Integer = 0 To Content.Length - 1
                        Dim CharValue As Char = Content.Chars(iChar)

                        If IsNumeric(CharValue) Then
                            If String.IsNullOrWhiteSpace(Result) AndAlso CharValue = "0" Then
                                Continue For
                            Else
                                Result &= CharValue
                            End If

                        ElseIf Result.Length < 10 AndAlso InvalidChars.Contains(CharValue) Then
                            Continue For
                        Else
                            Exit For
                        End If

                        ' After two digits the number must start with "45" or "8"; for example
                        ' "1234567890" stops at "12" and is then discarded for its length.
                        If Result.Length = 2 AndAlso Result <> "45" AndAlso Result.First <> "8" Then
                            Exit For
                        End If
                    Next

                    'Si hay margen de 2 +-10, admitir pedidos de 8 a 12 dígitos.
                    If Margin = 0 Then
                        If Result.Length = 10 Then
                            Exit While
                        Else
                            Result = String.Empty
                        End If
                    Else
                        'Si no debe tener 10 +- margen dígitos, entonces no es pedido.
                        If Result.Length >= 10 - Margin AndAlso Result.Length <= 10 + Margin Then
                            Exit While
                        Else
                            Result = String.Empty
                        End If
                    End If

                End If
            End While

        Catch ex As Exception
            Throw New Exception($"FindOCNHByKeyWord: {ex.Message}")
        End Try

        Return Result
    End Function
    ''' <summary>
    ''' Scans the whole text without keywords for tokens of exactly ten digits starting with 45 or
    ''' 8, returning each once in order of appearance; errors are written to the console and
    ''' whatever was found so far is returned.
    ''' </summary>
    Public Function FindOCNH(Content As String) As List(Of String)
        Dim LisResultss As New List(Of String)
        Try
            Dim PatternValidChars As New Regex("[^0-9$%.,]+")
            ' Every run of characters other than digits, '$', '%', '.' and ',' becomes a space and
            ' doubled symbols are removed, so amounts keep their symbols and can be told apart
            ' from plain numbers.
            Dim ContentClear As String = PatternValidChars.Replace(Content, " ").Replace("$$", String.Empty).Replace("%%", String.Empty).Replace("..", String.Empty).Replace(",,", String.Empty)

            Dim PreviousChar As String = String.Empty
            For Each t As String In ContentClear.Split(New String() {" "}, StringSplitOptions.RemoveEmptyEntries)
                Dim Valor As String = t

                'Primero remover caracteres al inicio y fin (excepto cuando no se hayan convertido a espacios, como en cantidades, importes, precio, etc.)
                If Valor.Length > 10 Then
                    If Valor.Contains(".") Then
                        'Revisar caso al final
                        If Valor.IndexOf(".") = Valor.Length - 1 Then Valor = Valor.Remove(Valor.Length - 1, 1)
                        'Revisar caso al inicio
                        If Valor.IndexOf(".") = 0 Then Valor = Valor.Remove(0, 1)
                    End If
                    If Valor.Contains(",") Then
                        'Revisar caso al final
                        If Valor.IndexOf(",") = Valor.Length - 1 Then Valor = Valor.Remove(Valor.Length - 1, 1)
                        'Revisar caso al inicio
                        If Valor.IndexOf(",") = 0 Then Valor = Valor.Remove(0, 1)
                    End If
                End If

                'Validar datos de facturas (NH)
                If Not Valor.Contains("$") AndAlso Not Valor.Contains("%") AndAlso
                   Not Valor.Contains(".") AndAlso Not Valor.Contains(",") AndAlso
                   PreviousChar <> "$" AndAlso Valor.Length = 10 AndAlso (Valor.Substring(0, 2) = "45" OrElse Valor.Substring(0, 1) = "8") Then
                    If Not LisResultss.Contains(Valor) Then
                        LisResultss.Add(Valor)
                    End If
                End If

                ' The token is kept so a number right after a lone "$" is treated as an amount: in
                ' "$ 8000000000" it is skipped, while in "Pedido 4500123456" it passes.
                PreviousChar = Valor
            Next

        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try

        Return LisResultss
    End Function
    ''' <summary>
    ''' Extracts the text of every page with iTextSharp (pages are numbered from 1), upper-cases it
    ''' and reports whether it contains the trimmed, upper-cased name; a blank name throws. The
    ''' reader is closed in Finally on every path.
    ''' </summary>
    Public Function PdfContainRazonSocial(PdfPath As String, RazonSocial As String) As Boolean
        Dim reader As iTextSharp.text.pdf.PdfReader = Nothing
        Try
            If String.IsNullOrWhiteSpace(RazonSocial) Then
                Throw New Exception("No se recibió la Razón Social.")
            End If

            reader = New iTextSharp.text.pdf.PdfReader(PdfPath)

            Dim bodyAsString As String = String.Empty
            For PageIndex As Integer = 1 To reader.NumberOfPages
                If Not String.IsNullOrWhiteSpace(bodyAsString) Then bodyAsString &= vbCrLf
                bodyAsString &= PdfTextExtractor.GetTextFromPage(reader, PageIndex)
            Next

            'Normalizar para facilitar búsqueda de coincidencia
            bodyAsString = bodyAsString.Trim.ToUpper

            Return bodyAsString.Contains(RazonSocial.Trim.ToUpper)

        Catch ex As Exception
            Throw New Exception($"PdfContainRazonSocial: {ex.Message}")
        Finally
            If reader IsNot Nothing Then
                reader.Close()
                reader.Dispose()
            End If
        End Try
    End Function
#End Region

#Region "Revalidate"
    ''' <summary>
    ''' Runs only when IsEnabledValInternaNH allows it and ComprobanteInfo is given. The PDF beside
    ''' the CFD file replaces the invoice's PDFFile attachment under its OperationBookId and
    ''' OperationId, and then ValInternaNH runs against the row.
    ''' </summary>
    Public Sub NH_Revalidate(ComprobanteInfo As CLS_ComprobanteInfo, ByRef CfdRow As DataRow)
        Try
            'Revalidar es necesario cuando el campo NH puede cambiar cuando:
            '1. Se hace la importación de un GR
            '2. Se asocia una factura a un GR
            '3. Se modifica una factura manualmente
            '4. Se modifica un GR manualmente
            If IsEnabledValInternaNH() AndAlso ComprobanteInfo IsNot Nothing Then

                'Si el campo CfdFileName existe, entonces obtener el PDFFile asociado al Cfd.
                If CfdRow IsNot Nothing AndAlso CfdRow.Table.Columns.Contains("CfdFileName") Then
                    ' The PDF has the same folder and name as CfdFileName with the extension .pdf,
                    ' e.g. A1.xml gives A1.pdf; nothing is attached when that file does not exist.
                    Dim PdfPath As String = $"{Path.Combine(Path.GetDirectoryName(CfdRow("CfdFileName").ToString), Path.GetFileNameWithoutExtension(CfdRow("CfdFileName").ToString))}.pdf"
                    If Not String.IsNullOrEmpty(PdfPath) AndAlso File.Exists(PdfPath) Then

                        Dim FileFieldAtachmentBal As New CLS_FileFieldAttachmentBAL With {.ConnectionString = Me.ConnectionString}
                        With ComprobanteInfo
                            ' The old attachment is deleted before the upload so the operation
                            ' keeps a single PDFFile; the upload is stamped with the current
                            ' user's initials.
                            FileFieldAtachmentBal.DeleteFile(.OperationBookId, "E", .OperationId, "PDFFile")
                            FileFieldAtachmentBal.UploadFile(.OperationBookId, "E", .OperationId, "PDFFile", LORVAVEX.PROCNASA.[GLOBAL].gUsuario.Iniciales, PdfPath)
                        End With

                    End If
                End If

                'Regresar validación
                Dim OldNumDoc As Object = CfdRow("NUM_DOC")
                ' NUM_DOC holds the stored invoice Id only while ValInternaNH runs; the Finally
                ' restores the previous value even when validation throws.
                CfdRow("NUM_DOC") = ComprobanteInfo.Id

                Try
                    ValInternaNH(CfdRow)
                Finally
                    CfdRow("NUM_DOC") = OldNumDoc
                End Try
            End If
        Catch
            ' Rethrows unchanged, keeping the original stack trace.
            Throw
        End Try
    End Sub

#End Region

End Class
End Namespace
