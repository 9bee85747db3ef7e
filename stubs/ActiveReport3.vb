' Stand-in for the reporting library DataDynamics.ActiveReports (no registry serves it): a small
' working engine with only the members that this project's reports call, written from those callers.
' Run formats the sections over the rows of DataSource into bands and lays them into pages in inches.
Namespace DataDynamics.ActiveReports

    Public Enum NewPage
        None
        Before
        After
    End Enum

    Public Enum TextAlignment
        Left
        Center
        Right
    End Enum

    Public Enum BorderLineStyle
        None
    End Enum

    Public Enum ShapeType
        Rectangle
        RoundRect
    End Enum

    Public Enum LayoutAction
        PrintSection = 1
    End Enum

    Public Class Border
        Public Property BottomColor As Color
        Public Property BottomStyle As BorderLineStyle
        Public Property LeftColor As Color
        Public Property LeftStyle As BorderLineStyle
        Public Property RightColor As Color
        Public Property RightStyle As BorderLineStyle
        Public Property TopColor As Color
        Public Property TopStyle As BorderLineStyle
    End Class

    Public Class Margins
        Public Property Top As Single = 1
        Public Property Bottom As Single = 1
        Public Property Left As Single = 1
        Public Property Right As Single = 1
    End Class

    Public Class PageSettings
        Public Property PaperWidth As Single = 8.5F
        Public Property PaperHeight As Single = 11
        Public Property Margins As New Margins
        Public Property Orientation As Document.PageOrientation = Document.PageOrientation.Portrait
    End Class

    ''' <summary>One formatted section (or one band of a subreport): its height and its drawn items.</summary>
    Friend Class Band
        Public Height As Single
        Public NewPageBefore As Boolean
        Public NewPageAfter As Boolean
        Public ReadOnly Items As New List(Of Document.PageItem)
    End Class

    Public MustInherit Class ARControl
        Implements ComponentModel.ISupportInitialize
        Public Property Name As String = ""
        Public Property Left As Single
        Public Property Top As Single
        Public Property Width As Single = 1
        Public Property Height As Single = 0.2F
        Public Property Visible As Boolean = True
        Public Property Border As New Border

        Public Sub BeginInit() Implements ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ComponentModel.ISupportInitialize.EndInit
        End Sub

        Friend Overridable Function Bottom() As Single
            Return Top + Height
        End Function

        Friend MustOverride Sub Lay(ByVal band As Band, ByVal sectionHeight As Single)
    End Class

    Public MustInherit Class TextControl
        Inherits ARControl
        Public Property Text As String = ""
        Public Property Font As New Font("Arial", 10)
        Public Property ForeColor As Color = Color.Black
        Public Property Alignment As TextAlignment
        Public Property Style As String = ""
        Public Property HyperLink As String

        ''' <summary>
        ''' Style and HyperLink are stored but never drawn here, whereas ActiveReports applies a
        ''' control's Style to its text.
        ''' </summary>
        Friend Overrides Sub Lay(ByVal band As Band, ByVal sectionHeight As Single)
            band.Items.Add(New Document.PageItem With {.Kind = Document.ItemKind.Text, .X = Left, .Y = Top, .Width = Width, .Height = Height,
                           .Text = Text, .Font = Font, .Color = ForeColor, .Alignment = Alignment})
        End Sub
    End Class

    Public Class Label
        Inherits TextControl
    End Class

    ''' <summary>A text box takes the value of its DataField from each row, and grows to its wrapped text.</summary>
    Public Class TextBox
        Inherits TextControl
        Public Property DataField As String = ""
        Public Property Value As Object

        Friend Sub Grow()
            If Text.Length > 0 Then Height = Math.Max(Height, Document.Page.Measure(Text, Font, Width).Height)
        End Sub
    End Class

    Public Class Line
        Inherits ARControl
        Public Property X1 As Single
        Public Property X2 As Single
        Public Property Y1 As Single
        Public Property Y2 As Single
        Public Property LineWeight As Single = 1
        ''' <summary>The lower end follows the bottom of the section as it is printed.</summary>
        Public Property AnchorBottom As Boolean

        Friend Overrides Function Bottom() As Single
            Return Math.Max(Y1, Y2)
        End Function

        Friend Overrides Sub Lay(ByVal band As Band, ByVal sectionHeight As Single)
            Dim endY As Single = If(AnchorBottom, sectionHeight, Y2)
            band.Items.Add(New Document.PageItem With {.Kind = Document.ItemKind.Line, .X = X1, .Y = Y1, .Width = X2 - X1, .Height = endY - Y1,
                           .Color = Color.Black, .LineWeight = LineWeight})
        End Sub
    End Class

    Public Class Shape
        Inherits ARControl
        Public Property Style As ShapeType
        ''' <summary>Percent of half the shorter side.</summary>
        Public Property RoundingRadius As Single

        Friend Overrides Sub Lay(ByVal band As Band, ByVal sectionHeight As Single)
            band.Items.Add(New Document.PageItem With {.Kind = If(Style = ShapeType.RoundRect, Document.ItemKind.RoundRect, Document.ItemKind.Rectangle),
                           .X = Left, .Y = Top, .Width = Width, .Height = Height, .Color = Color.Black,
                           .Radius = Math.Min(Width, Height) / 2 * RoundingRadius / 100})
        End Sub
    End Class

    Public Class Picture
        Inherits ARControl
        Public Property Image As Image

        Friend Overrides Sub Lay(ByVal band As Band, ByVal sectionHeight As Single)
            If Image IsNot Nothing Then band.Items.Add(New Document.PageItem With {.Kind = Document.ItemKind.Image, .X = Left, .Y = Top, .Width = Width, .Height = Height, .Image = Image})
        End Sub
    End Class

    ''' <summary>Runs its Report inside the section that holds it; see ActiveReport3.FormatSection.</summary>
    Public Class SubReport
        Inherits ARControl
        Public Property Report As ActiveReport3

        Friend Overrides Sub Lay(ByVal band As Band, ByVal sectionHeight As Single)
        End Sub
    End Class

    Public MustInherit Class Section
        Public Property Name As String = ""
        Public Property Height As Single
        Public Property Visible As Boolean = True
        Public Property NewPage As NewPage
        Public Property CanShrink As Boolean
        Public ReadOnly Property Controls As New List(Of ARControl)
        Public Event Format As EventHandler
        Public Event BeforePrint As EventHandler

        Friend Sub OnFormat()
            RaiseEvent Format(Me, EventArgs.Empty)
        End Sub

        Friend Sub OnBeforePrint()
            RaiseEvent BeforePrint(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class PageHeader
        Inherits Section
    End Class

    Public Class PageFooter
        Inherits Section
    End Class

    Public Class GroupHeader
        Inherits Section
        ''' <summary>A new group starts each time the value of this field changes from one row to the next.</summary>
        Public Property DataField As String = ""
    End Class

    Public Class GroupFooter
        Inherits Section
    End Class

    Public Class Detail
        Inherits Section
        Public Property ColumnSpacing As Single
    End Class

    Public Class ActiveReport3
        Inherits ComponentModel.Component
        Implements ComponentModel.ISupportInitialize

        Public Property MasterReport As Boolean
        Public Property PageSettings As New PageSettings
        Public Property PrintWidth As Single = 6.5F
        Public ReadOnly Property Sections As New List(Of Section)
        ''' <summary>
        ''' The rules put here are never read by this stub; ActiveReports applies the named styles
        ''' of its style sheet to the controls.
        ''' </summary>
        Public ReadOnly Property StyleSheet As New List(Of Global.DDCssLib.StyleSheetRule)
        Public ReadOnly Property Document As New Global.DataDynamics.ActiveReports.Document.Document
        ''' <summary>A DataTable whose rows the report walks; Nothing prints the sections once.</summary>
        Public Property DataSource As Object
        Public Property LayoutAction As LayoutAction
        Public Event ReportStart As EventHandler

        Public Sub BeginInit() Implements ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ComponentModel.ISupportInitialize.EndInit
        End Sub

        Public Function CmToInch(ByVal cm As Single) As Single
            Return cm / 2.54F
        End Function

        ''' <summary>
        ''' Licence check of the library: this stand-in accepts no key as valid, so it stays unlicensed and
        ''' every page it lays carries a line saying so. It never throws, so the report still runs.
        ''' </summary>
        Public Sub SetLicense(ByVal key As String)
        End Sub

        Public Sub Run(ByVal syncDocument As Boolean)
            Document.Pages.Clear()
            Dim pager As New Pager(Me)
            For Each band In FormatRows()
                pager.Place(band)
            Next
            pager.Finish()
        End Sub

        ''' <summary>Raises ReportStart, then formats the group headers, details and group footers over the rows.</summary>
        Friend Function FormatRows() As List(Of Band)
            RaiseEvent ReportStart(Me, EventArgs.Empty)
            Dim bands As New List(Of Band)
            Dim table = TryCast(DataSource, DataTable)
            Dim rows As IEnumerable(Of DataRow) = If(table Is Nothing, New DataRow() {Nothing}, table.Rows.Cast(Of DataRow)())
            Dim header = Sections.OfType(Of GroupHeader)().FirstOrDefault()
            Dim footer = Sections.OfType(Of GroupFooter)().FirstOrDefault()
            Dim first As Boolean = True
            Dim key As Object = Nothing
            For Each row In rows
                Dim newKey As Object = If(row Is Nothing OrElse header Is Nothing OrElse header.DataField = "", Nothing, row(header.DataField))
                Dim breaks As Boolean = first OrElse Not Object.Equals(newKey, key)
                If breaks AndAlso Not first Then bands.AddRange(FormatSection(footer))
                If row IsNot Nothing Then Bind(row)
                If breaks Then bands.AddRange(FormatSection(header))
                bands.AddRange(FormatSection(Sections.OfType(Of Detail)().FirstOrDefault()))
                first = False
                key = newKey
            Next
            If Not first Then bands.AddRange(FormatSection(footer))
            Return bands
        End Function

        Private Sub Bind(ByVal row As DataRow)
            For Each box In Sections.SelectMany(Function(s) s.Controls).OfType(Of TextBox)()
                If box.DataField <> "" AndAlso row.Table.Columns.Contains(box.DataField) Then
                    Dim value As Object = row(box.DataField)
                    box.Value = If(IsDBNull(value), Nothing, value)
                    box.Text = If(box.Value Is Nothing, "", box.Value.ToString())
                End If
            Next
        End Sub

        ''' <summary>
        ''' Format, then BeforePrint, then the visible controls as one band; a subreport adds the bands of its
        ''' own report below the controls above it.
        ''' </summary>
        Friend Function FormatSection(ByVal section As Section) As List(Of Band)
            Dim bands As New List(Of Band)
            If section Is Nothing Then Return bands
            section.OnFormat()
            If Not section.Visible Then Return bands
            For Each box In section.Controls.OfType(Of TextBox)()
                If box.Visible Then box.Grow()
            Next
            section.OnBeforePrint()
            Dim shown = section.Controls.Where(Function(c) c.Visible).ToList()
            Dim subReport = shown.OfType(Of SubReport)().FirstOrDefault(Function(s) s.Report IsNot Nothing)
            Dim own As New Band With {.NewPageBefore = section.NewPage = NewPage.Before}
            own.Height = If(section.CanShrink, 0, section.Height)
            For Each control In shown
                If Not TypeOf control Is SubReport Then own.Height = Math.Max(own.Height, control.Bottom())
            Next
            For Each control In shown
                control.Lay(own, own.Height)
            Next
            bands.Add(own)
            If subReport IsNot Nothing Then
                own.Height = subReport.Top
                For Each band In subReport.Report.FormatRows()
                    For Each item In band.Items
                        item.X += subReport.Left
                    Next
                    bands.Add(band)
                Next
            End If
            bands(bands.Count - 1).NewPageAfter = section.NewPage = NewPage.After
            Return bands
        End Function
    End Class

    ''' <summary>Lays bands into pages: page header at the top of each page, page footer at its bottom.</summary>
    Friend Class Pager
        Private ReadOnly report As ActiveReport3
        Private page As Document.Page
        Private y As Single
        Private contentTop As Single
        Private breakPending As Boolean

        Public Sub New(ByVal report As ActiveReport3)
            Me.report = report
        End Sub

        Private ReadOnly Property Footer As PageFooter
            Get
                Return report.Sections.OfType(Of PageFooter)().FirstOrDefault()
            End Get
        End Property

        Private ReadOnly Property Bottom As Single
            Get
                Return page.Height - report.PageSettings.Margins.Bottom - If(Footer Is Nothing OrElse Not Footer.Visible, 0, Footer.Height)
            End Get
        End Property

        Public Sub Place(ByVal band As Band)
            If page Is Nothing OrElse (y > contentTop AndAlso (band.NewPageBefore OrElse breakPending OrElse y + band.Height > Bottom)) Then NewPage()
            Put(band)
            breakPending = band.NewPageAfter
        End Sub

        Private Sub Put(ByVal band As Band)
            For Each item In band.Items
                page.Items.Add(item.MovedBy(report.PageSettings.Margins.Left, y))
            Next
            y += band.Height
        End Sub

        Private Sub NewPage()
            ClosePage()
            Dim landscape As Boolean = report.PageSettings.Orientation = Document.PageOrientation.Landscape
            page = New Document.Page With {.Width = If(landscape, report.PageSettings.PaperHeight, report.PageSettings.PaperWidth),
                                           .Height = If(landscape, report.PageSettings.PaperWidth, report.PageSettings.PaperHeight)}
            page.Items.Add(New Document.PageItem With {.Kind = Document.ItemKind.Text, .X = report.PageSettings.Margins.Left, .Y = page.Height - 0.3F,
                           .Width = page.Width, .Height = 0.2F, .Text = "Report library stand-in: unlicensed", .Font = New Font("Arial", 7), .Color = Color.Gray})
            report.Document.Pages.Add(page)
            y = report.PageSettings.Margins.Top
            For Each band In report.FormatSection(report.Sections.OfType(Of PageHeader)().FirstOrDefault())
                Put(band)
            Next
            contentTop = y
        End Sub

        Private Sub ClosePage()
            If page Is Nothing Then Return
            y = Bottom
            For Each band In report.FormatSection(Footer)
                Put(band)
            Next
        End Sub

        Public Sub Finish()
            If page Is Nothing Then NewPage()
            ClosePage()
        End Sub
    End Class

End Namespace

Namespace DDCssLib

    Public Class StyleSheetRule
        Public ReadOnly Property Text As String
        Public ReadOnly Property Name As String
        Public ReadOnly Property BaseName As String

        Public Sub New(ByVal text As String, ByVal name As String, Optional ByVal baseName As String = "")
            Me.Text = text
            Me.Name = name
            Me.BaseName = baseName
        End Sub
    End Class

End Namespace
