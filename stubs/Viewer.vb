' Stand-in for the reporting library DataDynamics.ActiveReports (no registry serves it): a Windows Forms
' viewer that draws all pages of its Document one below the other, scrollable, under a tool strip whose
' buttons raise ToolClick.
Namespace DataDynamics.ActiveReports.Toolbar

    Public Enum ButtonStyle
        PushButton
    End Enum

    Public MustInherit Class Tool
        Public Property Id As Integer
        Friend MustOverride Function CreateItem(ByVal strip As ViewerToolbar) As ToolStripItem
    End Class

    Public Class Separator
        Inherits Tool

        Friend Overrides Function CreateItem(ByVal strip As ViewerToolbar) As ToolStripItem
            Return New ToolStripSeparator
        End Function
    End Class

    Public Class Button
        Inherits Tool
        Public Property Caption As String = ""
        Public Property ButtonStyle As ButtonStyle
        Public Property ImageIndex As Integer = -1

        Friend Overrides Function CreateItem(ByVal strip As ViewerToolbar) As ToolStripItem
            Dim item As New ToolStripButton(Caption) With {.ImageIndex = ImageIndex, .Name = "Tool" & Id}
            AddHandler item.Click, Sub() strip.OnToolClick(Me)
            Return item
        End Function
    End Class

    Public Class ToolClickEventArgs
        Inherits EventArgs
        Public ReadOnly Property Tool As Tool

        Public Sub New(ByVal tool As Tool)
            Me.Tool = tool
        End Sub
    End Class

    ''' <summary>Adding a tool puts its item on the strip.</summary>
    Public Class ToolCollection
        Inherits ObjectModel.Collection(Of Tool)
        Private ReadOnly strip As ViewerToolbar

        Friend Sub New(ByVal strip As ViewerToolbar)
            Me.strip = strip
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal tool As Tool)
            MyBase.InsertItem(index, tool)
            strip.Items.Insert(index, tool.CreateItem(strip))
        End Sub
    End Class

    Public Class ViewerToolbar
        Inherits ToolStrip
        Public ReadOnly Property Images As New ImageList
        Public ReadOnly Property Tools As ToolCollection
        Friend Event ToolClick(ByVal tool As Tool)

        Public Sub New()
            ' The strip starts with no tools in this stub, while the ActiveReports viewer toolbar
            ' comes with its own default buttons; here only tools added through Tools appear.
            MyBase.New(New ToolStripItem() {})
            Tools = New ToolCollection(Me)
            ImageList = Images
        End Sub

        Friend Sub OnToolClick(ByVal tool As Tool)
            RaiseEvent ToolClick(tool)
        End Sub
    End Class

End Namespace

Namespace DataDynamics.ActiveReports.Viewer

    Public Class Viewer
        Inherits UserControl
        Private Const Gap As Single = 0.2F
        Public ReadOnly Property Toolbar As New Global.DataDynamics.ActiveReports.Toolbar.ViewerToolbar
        Public Event ToolClick(ByVal sender As Object, ByVal e As Global.DataDynamics.ActiveReports.Toolbar.ToolClickEventArgs)
        Private ReadOnly scroller As New Panel With {.Dock = DockStyle.Fill, .AutoScroll = True, .BackColor = Color.DimGray}
        Private ReadOnly sheet As New Panel With {.Location = Point.Empty, .Size = Drawing.Size.Empty}
        Private _Document As Global.DataDynamics.ActiveReports.Document.Document

        Public Sub New()
            scroller.Controls.Add(sheet)
            Controls.Add(scroller)
            Controls.Add(Toolbar)
            AddHandler sheet.Paint, AddressOf DrawPages
            AddHandler Toolbar.ToolClick, Sub(tool) RaiseEvent ToolClick(Me, New Global.DataDynamics.ActiveReports.Toolbar.ToolClickEventArgs(tool))
        End Sub

        Public Property Document As Global.DataDynamics.ActiveReports.Document.Document
            Get
                Return _Document
            End Get
            Set(ByVal value As Global.DataDynamics.ActiveReports.Document.Document)
                _Document = value
                Dim width As Single = value.Pages.Select(Function(p) p.Width).DefaultIfEmpty(0).Max() + Gap * 2
                Dim height As Single = value.Pages.Sum(Function(p) p.Height + Gap) + Gap
                sheet.Size = New Size(CInt(width * 96), CInt(height * 96))
                sheet.Invalidate()
            End Set
        End Property

        Private Sub DrawPages(ByVal sender As Object, ByVal e As PaintEventArgs)
            If _Document Is Nothing Then Return
            Dim top As Single = Gap
            For Each page In _Document.Pages
                Dim state = e.Graphics.Save()
                e.Graphics.PageUnit = GraphicsUnit.Pixel
                e.Graphics.TranslateTransform(Gap * e.Graphics.DpiX, top * e.Graphics.DpiY)
                page.Draw(e.Graphics)
                e.Graphics.Restore(state)
                top += page.Height + Gap
            Next
        End Sub
    End Class

End Namespace
