' Stand-in for DevExpress.XtraReports.UI.XtraReport: a banded report over a data source (DataSource, or the XML file
' at XmlDataPath); prints page header, one detail band per row and page footer; exports to PDF and previews on screen.
' A header or footer control bound to "Table.Field" of the data set (or a field of the report's table) prints that
' table's first row (header) or last row (footer).
Imports System.IO
Imports DevExpress.XtraPrinting

Namespace DevExpress.XtraReports.UI
    Public Class XtraReport
        Inherits System.ComponentModel.Component

        Public ReadOnly Property Bands As New BandCollection()
        Public ReadOnly Property Watermark As New Drawing.PageWatermark()
        Public Property DataSource As Object
        Public Property DataMember As String
        Public Property XmlDataPath As String
        Public Property Margins As New System.Drawing.Printing.Margins(100, 100, 100, 100)
        Public Property PageWidth As Integer = 850
        Public Property PageHeight As Integer = 1100
        Public Property Version As String
        Public Property Name As String
        Public Property DisplayName As String
        Public Property Landscape As Boolean
        Public Property Layout As Byte()

        ''' <summary>Loads a report layout written by SaveLayout (other layouts are kept as bytes only).</summary>
        Public Shared Function FromStream(stream As Stream, loadState As Boolean) As XtraReport
            If stream.CanSeek Then stream.Position = 0
            Dim ms As New MemoryStream()
            stream.CopyTo(ms)
            Dim r As New XtraReport With {.Layout = ms.ToArray()}
            Dim x As XElement = Nothing
            Try
                ms.Position = 0
                x = XElement.Load(ms)
            Catch ex As Xml.XmlException
            End Try
            ' A stream that is not this stub's XML layout (such as a DevExpress REPX layout) gives
            ' an empty report keeping only the bytes in Layout, and loadState is never read;
            ' DevExpress rebuilds the report from its layout.
            If x Is Nothing OrElse x.Name <> "XtraReport" Then Return r
            r.PageWidth = CInt(x.@PageWidth) : r.PageHeight = CInt(x.@PageHeight) : r.Landscape = CBool(x.@Landscape) : r.DataMember = x.@DataMember
            For Each b In x.Elements("Band")
                Dim band = CType(Activator.CreateInstance(GetType(Band).Assembly.GetType("DevExpress.XtraReports.UI." & b.@Kind)), Band)
                band.Height = CInt(b.@Height)
                For Each c In b.Elements("Control")
                    Dim ctl = CType(Activator.CreateInstance(GetType(Band).Assembly.GetType("DevExpress.XtraReports.UI." & c.@Kind)), XRControl)
                    ctl.Name = c.@Name : ctl.Text = c.@Text
                    ctl.Location = New Point(CInt(c.@X), CInt(c.@Y)) : ctl.Size = New Size(CInt(c.@Width), CInt(c.@Height))
                    ctl.TextAlignment = CType([Enum].Parse(GetType(TextAlignment), c.@TextAlignment), TextAlignment)
                    For Each d In c.Elements("Binding")
                        ctl.DataBindings.Add(New XRBinding(d.@Property, Nothing, d.@Member, d.@Format))
                    Next
                    band.Controls.Add(ctl)
                Next
                r.Bands.Add(band)
            Next
            Return r
        End Function

        ''' <summary>Writes the report's bands, controls and bindings as an XML layout (read back by FromStream).</summary>
        Public Sub SaveLayout(stream As Stream)
            ' Only page size, orientation, data member, and each control's kind, name, text,
            ' place, size, alignment and bindings are written; fonts, colours, visibility and
            ' padding are lost, which a DevExpress layout keeps.
            Dim x = <XtraReport PageWidth=<%= PageWidth %> PageHeight=<%= PageHeight %> Landscape=<%= Landscape %> DataMember=<%= If(DataMember, "") %>>
                        <%= From b In Bands Select <Band Kind=<%= b.GetType().Name %> Height=<%= b.Height %>>
                                                       <%= From c In b.Controls Select <Control Kind=<%= c.GetType().Name %> Name=<%= If(c.Name, "") %> Text=<%= If(c.Text, "") %>
                                                                                           X=<%= c.Location.X %> Y=<%= c.Location.Y %> Width=<%= c.Size.Width %> Height=<%= c.Size.Height %> TextAlignment=<%= c.TextAlignment %>>
                                                                                           <%= From d In c.DataBindings Select <Binding Property=<%= d.PropertyName %> Member=<%= d.DataMember %> Format=<%= If(d.FormatString, "") %>/> %>
                                                                                       </Control> %>
                                                   </Band> %>
                    </XtraReport>
            x.Save(stream)
        End Sub

        Public Sub SaveLayout(path As String)
            Using fs = File.Create(path)
                SaveLayout(fs)
            End Using
        End Sub

        ''' <summary>The data set the report reads (Nothing when its source is no data set); set by Rows.</summary>
        Private _data As DataSet
        Private _table As String

        ''' <summary>What a header (or footer, last) control bound to "Table.Field" reads: that table's first (last) row; a
        ''' field alone is of the report's table.</summary>
        Friend Class BandData
            Public Data As DataSet
            Public Table As String
            Public Last As Boolean

            Public Function Row(member As String) As DataRow
                Dim i = If(member, "").LastIndexOf("."c)
                Dim name = If(i > 0, member.Substring(0, i), Table)
                If Not Data.Tables.Contains(name) Then Return Nothing
                Dim t = Data.Tables(name)
                If t.Rows.Count = 0 Then Return Nothing
                Return t.Rows(If(Last, t.Rows.Count - 1, 0))
            End Function
        End Class

        Private Function Rows() As IEnumerable
            Dim src = DataSource
            If Not String.IsNullOrEmpty(XmlDataPath) AndAlso File.Exists(XmlDataPath) Then
                Dim ds As New DataSet()
                ds.ReadXml(XmlDataPath)
                src = ds
            End If
            Dim ds2 = TryCast(src, DataSet)
            _data = ds2
            If ds2 IsNot Nothing Then
                If ds2.Tables.Count = 0 Then Return New Object() {}
                src = If(Not String.IsNullOrEmpty(DataMember) AndAlso ds2.Tables.Contains(DataMember), ds2.Tables(DataMember), ds2.Tables(0))
                _table = CType(src, DataTable).TableName
            End If
            Dim dt = TryCast(src, DataTable)
            If dt IsNot Nothing Then Return dt.DefaultView
            Dim ls = TryCast(src, System.ComponentModel.IListSource)
            If ls IsNot Nothing Then Return ls.GetList()
            Return If(TryCast(src, IEnumerable), New Object() {})
        End Function

        ''' <summary>Lays the report out into pages.</summary>
        Friend Function CreatePages() As List(Of PrintedPage)
            Dim pages As New List(Of PrintedPage)
            Dim header = Bands.OfType(Of PageHeaderBand)().FirstOrDefault()
            Dim footer = Bands.OfType(Of PageFooterBand)().FirstOrDefault()
            Dim detail = Bands.OfType(Of DetailBand)().FirstOrDefault()
            Dim size = If(Landscape, New SizeF(PageHeight, PageWidth), New SizeF(PageWidth, PageHeight))
            Dim page As PrintedPage = Nothing
            Dim y As Single
            Dim bottom = size.Height - Margins.Bottom - If(footer Is Nothing, 0, footer.Height)
            Dim rowsRead = Rows()
            Dim first = If(_data Is Nothing, Nothing, New BandData With {.Data = _data, .Table = _table})
            Dim last = If(_data Is Nothing, Nothing, New BandData With {.Data = _data, .Table = _table, .Last = True})
            Dim newPage = Sub()
                              If page IsNot Nothing AndAlso footer IsNot Nothing Then Place(page, footer, last, bottom)
                              page = New PrintedPage With {.Size = size, .Watermark = Watermark.Text}
                              pages.Add(page)
                              y = Margins.Top
                              If header IsNot Nothing Then Place(page, header, first, y) : y += header.Height
                          End Sub
            newPage()
            If detail IsNot Nothing Then
                Dim any = False
                For Each row In rowsRead
                    any = True
                    If y + detail.Height > bottom AndAlso y > Margins.Top + If(header Is Nothing, 0, header.Height) Then newPage()
                    Place(page, detail, row, y)
                    y += detail.Height
                Next
                If Not any AndAlso DataSource Is Nothing AndAlso String.IsNullOrEmpty(XmlDataPath) Then Place(page, detail, Nothing, y)
            End If
            If footer IsNot Nothing Then Place(page, footer, last, bottom)
            Return pages
        End Function

        Private Sub Place(page As PrintedPage, band As Band, row As Object, top As Single)
            For Each c In band.Controls
                If Not c.Visible Then Continue For
                ' Only text, font and alignment reach the page, so ForeColor, BackColor and
                ' Padding do not print here as they do in DevExpress.
                page.Add(New RectangleF(Margins.Left + c.Location.X, top + c.Location.Y, c.Size.Width, c.Size.Height), c.PrintText(row), c.Font, c.TextAlignment)
            Next
        End Sub

        Public Sub ExportToPdf(path As String)
            PdfWriter.Write(CreatePages(), path)
        End Sub

        Public Sub ExportToPdf(stream As Stream)
            PdfWriter.Write(CreatePages(), stream)
        End Sub
    End Class
End Namespace
