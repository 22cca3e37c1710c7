' Stand-in helper (no DevExpress counterpart of its own): one laid-out page of a report or grid export:
' text boxes at positions in hundredths of an inch, as the PDF writer and the preview draw them.
Namespace DevExpress.XtraPrinting
    Friend Class PrintedPage
        Friend Class Box
            Public Bounds As RectangleF
            Public Text As String
            Public Font As Font
            Public Align As TextAlignment
        End Class

        Public ReadOnly Boxes As New List(Of Box)
        Public Property Size As New SizeF(850, 1100)
        Public Property Watermark As String

        Public Sub Add(bounds As RectangleF, text As String, font As Font, Optional align As TextAlignment = TextAlignment.TopLeft)
            Boxes.Add(New Box With {.Bounds = bounds, .Text = If(text, ""), .Font = If(font, SystemFonts.DefaultFont), .Align = align})
        End Sub

        ''' <summary>A window showing the pages one under the other.</summary>
        Public Shared Function PreviewForm(pages As IEnumerable(Of PrintedPage), title As String) As Form
            Dim f As New Form With {.Text = title, .Width = 900, .Height = 700, .StartPosition = FormStartPosition.CenterScreen}
            Dim flow As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .AutoScroll = True, .FlowDirection = FlowDirection.TopDown, .WrapContents = False, .BackColor = Color.Gray}
            For Each p In pages
                Dim page = p
                Dim box As New PictureBox With {.Size = New Size(CInt(p.Size.Width * 0.96F), CInt(p.Size.Height * 0.96F)), .Margin = New Padding(10)}
                AddHandler box.Paint, Sub(s, e) page.Draw(e.Graphics, 0.96F)
                flow.Controls.Add(box)
            Next
            f.Controls.Add(flow)
            Return f
        End Function

        ''' <summary>Draws the page on a graphics surface (preview and printing).</summary>
        Public Sub Draw(g As Graphics, scale As Single)
            g.Clear(Color.White)
            If Not String.IsNullOrEmpty(Watermark) Then
                Using f As New Font("Arial", 60 * scale, FontStyle.Bold), b As New SolidBrush(Color.FromArgb(60, Color.Red))
                    g.DrawString(Watermark, f, b, 100 * scale, Size.Height / 2 * scale)
                End Using
            End If
            For Each bx In Boxes
                Dim r As New RectangleF(bx.Bounds.X * scale, bx.Bounds.Y * scale, bx.Bounds.Width * scale, bx.Bounds.Height * scale)
                Using f As New Font(bx.Font.FontFamily, bx.Font.SizeInPoints * scale, bx.Font.Style), sf As New StringFormat()
                    sf.Alignment = If(bx.Align.ToString().EndsWith("Center"), StringAlignment.Center, If(bx.Align.ToString().EndsWith("Right"), StringAlignment.Far, StringAlignment.Near))
                    g.DrawString(bx.Text, f, Brushes.Black, r, sf)
                End Using
            Next
        End Sub
    End Class
End Namespace
