Option Strict Off
Option Explicit On

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class OrarioMensile_Dettaglio
    Inherits DataDynamics.ActiveReports.ActiveReport3

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Private WithEvents PageHeader1 As DataDynamics.ActiveReports.PageHeader
    Private WithEvents Detail1 As DataDynamics.ActiveReports.Detail
    Private WithEvents PageFooter1 As DataDynamics.ActiveReports.PageFooter

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(OrarioMensile_Dettaglio))
        Me.PageHeader1 = New DataDynamics.ActiveReports.PageHeader
        Me.Detail1 = New DataDynamics.ActiveReports.Detail
        Me.LineDettaglioDX = New DataDynamics.ActiveReports.Line
        Me.LineDettaglioSX = New DataDynamics.ActiveReports.Line
        Me.PageFooter1 = New DataDynamics.ActiveReports.PageFooter
        Me.GroupHeader1 = New DataDynamics.ActiveReports.GroupHeader
        Me.ShapeDipendente = New DataDynamics.ActiveReports.Shape
        Me.lblDipendente = New DataDynamics.ActiveReports.Label
        Me.txtDipendente = New DataDynamics.ActiveReports.Label
        Me.lineTitoli = New DataDynamics.ActiveReports.Line
        Me.GroupFooter1 = New DataDynamics.ActiveReports.GroupFooter
        Me.ShapeTotali = New DataDynamics.ActiveReports.Shape
        CType(Me.lblDipendente, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDipendente, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'PageHeader1
        '
        Me.PageHeader1.Height = 0.25!
        Me.PageHeader1.Name = "PageHeader1"
        '
        'Detail1
        '
        Me.Detail1.ColumnSpacing = 0!
        Me.Detail1.Controls.AddRange(New DataDynamics.ActiveReports.ARControl() {Me.LineDettaglioDX, Me.LineDettaglioSX})
        Me.Detail1.Height = 0.1458333!
        Me.Detail1.Name = "Detail1"
        '
        'LineDettaglioDX
        '
        Me.LineDettaglioDX.AnchorBottom = True
        Me.LineDettaglioDX.Border.BottomColor = System.Drawing.Color.Black
        Me.LineDettaglioDX.Border.BottomStyle = DataDynamics.ActiveReports.BorderLineStyle.None
        Me.LineDettaglioDX.Border.LeftColor = System.Drawing.Color.Black
        Me.LineDettaglioDX.Border.LeftStyle = DataDynamics.ActiveReports.BorderLineStyle.None
        Me.LineDettaglioDX.Border.RightColor = System.Drawing.Color.Black
        Me.LineDettaglioDX.Border.RightStyle = DataDynamics.ActiveReports.BorderLineStyle.None
        Me.LineDettaglioDX.Border.TopColor = System.Drawing.Color.Black
        Me.LineDettaglioDX.Border.TopStyle = DataDynamics.ActiveReports.BorderLineStyle.None
        Me.LineDettaglioDX.Height = 0.125!
        Me.LineDettaglioDX.Left = 6.8125!
        Me.LineDettaglioDX.LineWeight = 1.0!
        Me.LineDettaglioDX.Name = "LineDettaglioDX"
        Me.LineDettaglioDX.Top = 0!
        Me.LineDettaglioDX.Width = 0!
        Me.LineDettaglioDX.X1 = 6.8125!
        Me.LineDettaglioDX.X2 = 6.8125!
        Me.LineDettaglioDX.Y1 = 0!
        Me.LineDettaglioDX.Y2 = 0.125!
        '
        'LineDettaglioSX
        '
        Me.LineDettaglioSX.AnchorBottom = True
        Me.LineDettaglioSX.Border.BottomColor = System.Drawing.Color.Black
        Me.LineDettaglioSX.Border.BottomStyle = DataDynamics.ActiveReports.BorderLineStyle.None
        Me.LineDettaglioSX.Border.LeftColor = System.Drawing.Color.Black
        Me.LineDettaglioSX.Border.LeftStyle = DataDynamics.ActiveReports.BorderLineStyle.None
        Me.LineDettaglioSX.Border.RightColor = System.Drawing.Color.Black
        Me.LineDettaglioSX.Border.RightStyle = DataDynamics.ActiveReports.BorderLineStyle.None
        Me.LineDettaglioSX.Border.TopColor = System.Drawing.Color.Black
        Me.LineDettaglioSX.Border.TopStyle = DataDynamics.ActiveReports.BorderLineStyle.None
        Me.LineDettaglioSX.Height = 0.125!
        Me.LineDettaglioSX.Left = 0.1875!
        Me.LineDettaglioSX.LineWeight = 1.0!
        Me.LineDettaglioSX.Name = "LineDettaglioSX"
        Me.LineDettaglioSX.Top = 0!
        Me.LineDettaglioSX.Width = 0!
        Me.LineDettaglioSX.X1 = 0.1875!
        Me.LineDettaglioSX.X2 = 0.1875!
        Me.LineDettaglioSX.Y1 = 0!
        Me.LineDettaglioSX.Y2 = 0.125!
        '
        'PageFooter1
        '
        Me.PageFooter1.Height = 0.25!
        Me.PageFooter1.Name = "PageFooter1"
        '
        'GroupHeader1
        '
        Me.GroupHeader1.CanShrink = True
        Me.GroupHeader1.Controls.AddRange(New DataDynamics.ActiveReports.ARControl() {Me.ShapeDipendente, Me.lblDipendente, Me.txtDipendente, Me.lineTitoli})
        Me.GroupHeader1.Height = 1.260417!
        Me.GroupHeader1.Name = "GroupHeader1"
        '
        'ShapeDipendente
        '
        Me.ShapeDipendente.Border.BottomColor = System.Drawing.Color.Black
        Me.ShapeDipendente.Border.BottomStyle = DataDynamics.ActiveReports.BorderLineStyle.None
        Me.ShapeDipendente.Border.LeftColor = System.Drawing.Color.Black
        Me.ShapeDipendente.Border.LeftStyle = DataDynamics.ActiveReports.BorderLineStyle.None
        Me.ShapeDipendente.Border.RightColor = System.Drawing.Color.Black
        Me.ShapeDipendente.Border.RightStyle = DataDynamics.ActiveReports.BorderLineStyle.None
        Me.ShapeDipendente.Border.TopColor = System.Drawing.Color.Black
        Me.ShapeDipendente.Border.TopStyle = DataDynamics.ActiveReports.BorderLineStyle.None
        Me.ShapeDipendente.Height = 0.375!
        Me.ShapeDipendente.Left = 0!
        Me.ShapeDipendente.Name = "ShapeDipendente"
        Me.ShapeDipendente.RoundingRadius = 35.0!
        Me.ShapeDipendente.Style = DataDynamics.ActiveReports.ShapeType.RoundRect
        Me.ShapeDipendente.Top = 0!
        Me.ShapeDipendente.Width = 6.875!
        '
        'lblDipendente
        '
        Me.lblDipendente.Border.BottomColor = System.Drawing.Color.Black
        Me.lblDipendente.Border.BottomStyle = DataDynamics.ActiveReports.BorderLineStyle.None
        Me.lblDipendente.Border.LeftColor = System.Drawing.Color.Black
        Me.lblDipendente.Border.LeftStyle = DataDynamics.ActiveReports.BorderLineStyle.None
        Me.lblDipendente.Border.RightColor = System.Drawing.Color.Black
        Me.lblDipendente.Border.RightStyle = DataDynamics.ActiveReports.BorderLineStyle.None
        Me.lblDipendente.Border.TopColor = System.Drawing.Color.Black
        Me.lblDipendente.Border.TopStyle = DataDynamics.ActiveReports.BorderLineStyle.None
        Me.lblDipendente.Height = 0.1875!
        Me.lblDipendente.HyperLink = Nothing
        Me.lblDipendente.Left = 0.1041667!
        Me.lblDipendente.Name = "lblDipendente"
        Me.lblDipendente.Style = "ddo-char-set: 0; font-weight: bold; font-size: 9.75pt; "
        Me.lblDipendente.Text = "Dipendente"
        Me.lblDipendente.Top = 0.0625!
        Me.lblDipendente.Width = 1.625!
        '
        'txtDipendente
        '
        Me.txtDipendente.Border.BottomColor = System.Drawing.Color.Black
        Me.txtDipendente.Border.BottomStyle = DataDynamics.ActiveReports.BorderLineStyle.None
        Me.txtDipendente.Border.LeftColor = System.Drawing.Color.Black
        Me.txtDipendente.Border.LeftStyle = DataDynamics.ActiveReports.BorderLineStyle.None
        Me.txtDipendente.Border.RightColor = System.Drawing.Color.Black
        Me.txtDipendente.Border.RightStyle = DataDynamics.ActiveReports.BorderLineStyle.None
        Me.txtDipendente.Border.TopColor = System.Drawing.Color.Black
        Me.txtDipendente.Border.TopStyle = DataDynamics.ActiveReports.BorderLineStyle.None
        Me.txtDipendente.Height = 0.1875!
        Me.txtDipendente.HyperLink = Nothing
        Me.txtDipendente.Left = 1.760417!
        Me.txtDipendente.Name = "txtDipendente"
        Me.txtDipendente.Style = "ddo-char-set: 0; font-weight: bold; font-size: 9.75pt; white-space: nowrap; "
        Me.txtDipendente.Text = "Dipendente Descrizione"
        Me.txtDipendente.Top = 0.0625!
        Me.txtDipendente.Width = 1.8125!
        '
        'lineTitoli
        '
        Me.lineTitoli.Border.BottomColor = System.Drawing.Color.Black
        Me.lineTitoli.Border.BottomStyle = DataDynamics.ActiveReports.BorderLineStyle.None
        Me.lineTitoli.Border.LeftColor = System.Drawing.Color.Black
        Me.lineTitoli.Border.LeftStyle = DataDynamics.ActiveReports.BorderLineStyle.None
        Me.lineTitoli.Border.RightColor = System.Drawing.Color.Black
        Me.lineTitoli.Border.RightStyle = DataDynamics.ActiveReports.BorderLineStyle.None
        Me.lineTitoli.Border.TopColor = System.Drawing.Color.Black
        Me.lineTitoli.Border.TopStyle = DataDynamics.ActiveReports.BorderLineStyle.None
        Me.lineTitoli.Height = 0!
        Me.lineTitoli.Left = 0.375!
        Me.lineTitoli.LineWeight = 1.0!
        Me.lineTitoli.Name = "lineTitoli"
        Me.lineTitoli.Top = 0.3125!
        Me.lineTitoli.Width = 1.4375!
        Me.lineTitoli.X1 = 0.375!
        Me.lineTitoli.X2 = 1.8125!
        Me.lineTitoli.Y1 = 0.3125!
        Me.lineTitoli.Y2 = 0.3125!
        '
        'GroupFooter1
        '
        Me.GroupFooter1.Controls.AddRange(New DataDynamics.ActiveReports.ARControl() {Me.ShapeTotali})
        Me.GroupFooter1.Height = 0.2708333!
        Me.GroupFooter1.Name = "GroupFooter1"
        '
        'ShapeTotali
        '
        Me.ShapeTotali.Border.BottomColor = System.Drawing.Color.Black
        Me.ShapeTotali.Border.BottomStyle = DataDynamics.ActiveReports.BorderLineStyle.None
        Me.ShapeTotali.Border.LeftColor = System.Drawing.Color.Black
        Me.ShapeTotali.Border.LeftStyle = DataDynamics.ActiveReports.BorderLineStyle.None
        Me.ShapeTotali.Border.RightColor = System.Drawing.Color.Black
        Me.ShapeTotali.Border.RightStyle = DataDynamics.ActiveReports.BorderLineStyle.None
        Me.ShapeTotali.Border.TopColor = System.Drawing.Color.Black
        Me.ShapeTotali.Border.TopStyle = DataDynamics.ActiveReports.BorderLineStyle.None
        Me.ShapeTotali.Height = 0.25!
        Me.ShapeTotali.Left = 0!
        Me.ShapeTotali.Name = "ShapeTotali"
        Me.ShapeTotali.RoundingRadius = 35.0!
        Me.ShapeTotali.Style = DataDynamics.ActiveReports.ShapeType.RoundRect
        Me.ShapeTotali.Top = 0!
        Me.ShapeTotali.Width = 6.875!
        '
        'OrarioMensile_Dettaglio
        '
        Me.MasterReport = False
        Me.PageSettings.PaperHeight = 11.69!
        Me.PageSettings.PaperWidth = 8.27!
        Me.PrintWidth = 6.989586!
        Me.Sections.Add(Me.PageHeader1)
        Me.Sections.Add(Me.GroupHeader1)
        Me.Sections.Add(Me.Detail1)
        Me.Sections.Add(Me.GroupFooter1)
        Me.Sections.Add(Me.PageFooter1)
        Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-family: Arial; font-style: normal; text-decoration: none; font-weight: normal; font-size: 10pt; color: Black; ", "Normal"))
        Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-size: 16pt; font-weight: bold; ", "Heading1", "Normal"))
        Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-family: Times New Roman; font-size: 14pt; font-weight: bold; font-style: italic; ", "Heading2", "Normal"))
        Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-size: 13pt; font-weight: bold; ", "Heading3", "Normal"))
        CType(Me.lblDipendente, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDipendente, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
    End Sub

    Friend WithEvents GroupHeader1 As DataDynamics.ActiveReports.GroupHeader
    Friend WithEvents GroupFooter1 As DataDynamics.ActiveReports.GroupFooter
    Friend WithEvents LineDettaglioDX As DataDynamics.ActiveReports.Line
    Friend WithEvents LineDettaglioSX As DataDynamics.ActiveReports.Line
    Friend WithEvents ShapeDipendente As DataDynamics.ActiveReports.Shape
    Friend WithEvents lblDipendente As DataDynamics.ActiveReports.Label
    Friend WithEvents txtDipendente As DataDynamics.ActiveReports.Label
    Friend WithEvents lineTitoli As DataDynamics.ActiveReports.Line
    Friend WithEvents ShapeTotali As DataDynamics.ActiveReports.Shape
End Class
