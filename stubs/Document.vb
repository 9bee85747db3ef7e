' Stand-in for the reporting library DataDynamics.ActiveReports (no registry serves it): the laid-out
' document, its pages and drawn items in inches, and a printer. The printer is a device: this stand-in
' draws each page, Copies times, to PNG files in the folder that REPORTS_PRINTER_DIR names (default:
' the temp folder), with no dialog.
Imports System.Drawing.Drawing2D

Namespace DataDynamics.ActiveReports.Document

    Public Enum PageOrientation
        Portrait
        Landscape
    End Enum

    Public Enum ItemKind
        Text
        Line
        Rectangle
        RoundRect
        Image
    End Enum

    ''' <summary>One drawn item; for a line, Width and Height are the run from (X, Y) to its other end.</summary>
    Public Class PageItem
        Public Property Kind As ItemKind
        Public Property X As Single
        Public Property Y As Single
        Public Property Width As Single
        Public Property Height As Single
        Public Property Text As String
        Public Property Font As Font
        Public Property Color As Color
        Public Property Alignment As TextAlignment
        Public Property LineWeight As Single = 1
        Public Property Radius As Single
        Public Property Image As Image

        Friend Function MovedBy(ByVal dx As Single, ByVal dy As Single) As PageItem
            Dim moved = DirectCast(MemberwiseClone(), PageItem)
            moved.X += dx
            moved.Y += dy
            Return moved
        End Function
    End Class

    Public Class Page
        Private Shared ReadOnly Surface As Graphics = CreateSurface()
        Public Property Font As Font
        Public Property Width As Single
        Public Property Height As Single
        Public ReadOnly Property Items As New List(Of PageItem)

        Private Shared Function CreateSurface() As Graphics
            Dim g = Graphics.FromImage(New Bitmap(1, 1))
            g.PageUnit = GraphicsUnit.Pixel
            Return g
        End Function

        ''' <summary>Size in inches of the text in this page's Font.</summary>
        Public Function MeasureText(ByVal text As String) As SizeF
            Return Measure(text, Font, Single.MaxValue)
        End Function

        Friend Shared Function Measure(ByVal text As String, ByVal font As Font, ByVal width As Single) As SizeF
            SyncLock Surface
                Dim dpi As Single = Surface.DpiX
                Dim size = Surface.MeasureString(text, font, New SizeF(Math.Min(width, 100000.0F / dpi) * dpi, Single.MaxValue))
                Return New SizeF(size.Width / dpi, size.Height / dpi)
            End SyncLock
        End Function

        ''' <summary>Draws the page with its top left corner at the origin of g, in pixels of g's resolution
        ''' (Mono lays text out wrongly in inch units).</summary>
        Public Sub Draw(ByVal g As Graphics)
            g.PageUnit = GraphicsUnit.Pixel
            Dim dpi As Single = g.DpiX
            g.FillRectangle(Brushes.White, 0, 0, Width * dpi, Height * dpi)
            For Each item In Items
                Dim x = item.X * dpi, y = item.Y * dpi, w = item.Width * dpi, h = item.Height * dpi
                Using pen As New Pen(item.Color, item.LineWeight * dpi / 96.0F), brush As New SolidBrush(item.Color)
                    Select Case item.Kind
                        Case ItemKind.Text
                            Using format As New StringFormat With {.Alignment = CType(item.Alignment, StringAlignment), .FormatFlags = StringFormatFlags.NoClip}
                                g.DrawString(item.Text, item.Font, brush, New RectangleF(x, y, w, h), format)
                            End Using
                        Case ItemKind.Line
                            g.DrawLine(pen, x, y, x + w, y + h)
                        Case ItemKind.Rectangle
                            g.DrawRectangle(pen, x, y, w, h)
                        Case ItemKind.RoundRect
                            Using path As New GraphicsPath
                                Dim d As Single = Math.Max(item.Radius * 2 * dpi, 0.1F)
                                path.AddArc(x, y, d, d, 180, 90)
                                path.AddArc(x + w - d, y, d, d, 270, 90)
                                path.AddArc(x + w - d, y + h - d, d, d, 0, 90)
                                path.AddArc(x, y + h - d, d, d, 90, 90)
                                path.CloseFigure()
                                g.DrawPath(pen, path)
                            End Using
                        Case ItemKind.Image
                            g.DrawImage(item.Image, x, y, w, h)
                    End Select
                End Using
            Next
        End Sub
    End Class

    Public Class PrinterSettings
        Public Property Copies As Short = 1
    End Class

    Public Class Printer
        Public Property PaperKind As Drawing.Printing.PaperKind
        Public ReadOnly Property PrinterSettings As New PrinterSettings
    End Class

    Public Class Document
        Public ReadOnly Property Pages As New List(Of Page)
        Public ReadOnly Property Printer As New Printer

        ''' <summary>Prints every page Copies times: as PNG files in the printer folder (see the top of this file).</summary>
        Public Sub Print(ByVal showPrintDialog As Boolean, ByVal showPrintProgressDialog As Boolean)
            Dim folder = Environment.GetEnvironmentVariable("REPORTS_PRINTER_DIR")
            If String.IsNullOrEmpty(folder) Then folder = IO.Path.GetTempPath()
            IO.Directory.CreateDirectory(folder)
            Dim stamp = Now.ToString("yyyyMMdd_HHmmss_fff")
            For copy = 1 To Printer.PrinterSettings.Copies
                For number = 1 To Pages.Count
                    Dim page = Pages(number - 1)
                    Using bitmap As New Bitmap(CInt(page.Width * 96), CInt(page.Height * 96))
                        bitmap.SetResolution(96, 96)
                        Using g = Graphics.FromImage(bitmap)
                            page.Draw(g)
                        End Using
                        bitmap.Save(IO.Path.Combine(folder, String.Format("print_{0}_copy{1}_page{2}.png", stamp, copy, number)), Imaging.ImageFormat.Png)
                    End Using
                Next
            Next
        End Sub
    End Class

End Namespace
