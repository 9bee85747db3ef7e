' Stand-in for the reporting library DataDynamics.ActiveReports (no registry serves it): PDF export of a
' document's pages, handed to PDFsharp. Its fonts come from the DejaVu files of Debian's fonts-dejavu-core.
Imports PdfSharp.Drawing
Imports PdfSharp.Fonts

Namespace DataDynamics.ActiveReports.Export.Pdf

    ''' <summary>
    ''' Only Bold is taken from item.Font, so italic or underlined text comes out plain in this
    ''' stub, while the ActiveReports PDF export keeps the font's style.
    ''' </summary>
    Public Class PdfExport
        Private Const Points As Single = 72

        Shared Sub New()
            GlobalFontSettings.FontResolver = New DejaVuFonts
        End Sub

        Public Sub Export(ByVal document As Global.DataDynamics.ActiveReports.Document.Document, ByVal fileName As String)
            Using pdf As New PdfSharp.Pdf.PdfDocument
                For Each page In document.Pages
                    Dim pdfPage = pdf.AddPage()
                    pdfPage.Width = XUnit.FromInch(page.Width)
                    pdfPage.Height = XUnit.FromInch(page.Height)
                    Using g = XGraphics.FromPdfPage(pdfPage)
                        For Each item In page.Items
                            Dim pen As New XPen(XColor.FromArgb(item.Color.ToArgb()), item.LineWeight * 0.75)
                            Dim box As New XRect(item.X * Points, item.Y * Points, item.Width * Points, item.Height * Points)
                            Select Case item.Kind
                                Case Global.DataDynamics.ActiveReports.Document.ItemKind.Text
                                    Dim style = If(item.Font.Bold, XFontStyleEx.Bold, XFontStyleEx.Regular)
                                    Dim font As New XFont(item.Font.Name, item.Font.SizeInPoints, style)
                                    Dim format As New XStringFormat With {.Alignment = CType(item.Alignment, XStringAlignment), .LineAlignment = XLineAlignment.Near}
                                    ' One line per line of the text, never wrapped: PDF fonts are wider than the measured ones.
                                    For Each line In item.Text.Split(ChrW(10))
                                        g.DrawString(line.TrimEnd(ChrW(13)), font, New XSolidBrush(pen.Color), New XRect(box.X, box.Y, box.Width, font.GetHeight()), format)
                                        box.Y += font.GetHeight()
                                    Next
                                Case Global.DataDynamics.ActiveReports.Document.ItemKind.Line
                                    g.DrawLine(pen, box.X, box.Y, box.X + box.Width, box.Y + box.Height)
                                Case Global.DataDynamics.ActiveReports.Document.ItemKind.Rectangle
                                    g.DrawRectangle(pen, box)
                                Case Global.DataDynamics.ActiveReports.Document.ItemKind.RoundRect
                                    Dim d As Double = item.Radius * 2 * Points
                                    g.DrawRoundedRectangle(pen, box, New XSize(d, d))
                                Case Global.DataDynamics.ActiveReports.Document.ItemKind.Image
                                    Using stream As New IO.MemoryStream
                                        item.Image.Save(stream, Imaging.ImageFormat.Png)
                                        stream.Position = 0
                                        g.DrawImage(XImage.FromStream(stream), box)
                                    End Using
                            End Select
                        Next
                    End Using
                Next
                pdf.Save(fileName)
            End Using
        End Sub
    End Class

    ''' <summary>Every family maps to DejaVu Sans, regular or bold.</summary>
    Friend Class DejaVuFonts
        Implements IFontResolver

        Public Function ResolveTypeface(ByVal familyName As String, ByVal bold As Boolean, ByVal italic As Boolean) As FontResolverInfo Implements IFontResolver.ResolveTypeface
            Return New FontResolverInfo(If(bold, "DejaVuSans-Bold", "DejaVuSans"))
        End Function

        Public Function GetFont(ByVal faceName As String) As Byte() Implements IFontResolver.GetFont
            ' Font files are read from one fixed Linux folder, so export fails where the DejaVu
            ' files are absent; ActiveReports exports with the report's own installed fonts.
            Return IO.File.ReadAllBytes("/usr/share/fonts/truetype/dejavu/" & faceName & ".ttf")
        End Function
    End Class

End Namespace
