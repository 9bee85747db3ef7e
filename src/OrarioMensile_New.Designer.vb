<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class OrarioMensile_New
	Inherits DataDynamics.ActiveReports.ActiveReport3
	
	Public Sub New()
		MyBase.New
		
		'The Designer calls this method to initialize the report. Add any
		'initialization code after the InitializeComponent() call.
		
		'Required for Windows Form Designer support
		Me.InitializeComponent
	End Sub
	
	'Overrides the dispose method to clean up component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		MyBase.Dispose(disposing)
	End Sub
	
	'Required by the Visual Basic Report Designer
	Private WithEvents Detail1 As DataDynamics.ActiveReports.Detail
	Friend WithEvents PageHeader1 As DataDynamics.ActiveReports.PageHeader
	Friend WithEvents PageFooter1 As DataDynamics.ActiveReports.PageFooter
	Friend WithEvents GroupHeader1 As DataDynamics.ActiveReports.GroupHeader
	Friend WithEvents GroupFooter1 As DataDynamics.ActiveReports.GroupFooter
	'NOTE: The following procedure is required by the Visual Basic Report Designer
	'It can be modified using the Visual Basic Report Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()>  _
	Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(OrarioMensile_New))
		Me.Detail1 = New DataDynamics.ActiveReports.Detail
		Me.PageHeader1 = New DataDynamics.ActiveReports.PageHeader
		Me.PageFooter1 = New DataDynamics.ActiveReports.PageFooter
		Me.GroupHeader1 = New DataDynamics.ActiveReports.GroupHeader
		Me.GroupFooter1 = New DataDynamics.ActiveReports.GroupFooter
		CType(Me, System.ComponentModel.ISupportInitialize).BeginInit
		'
		'Detail1
		'
		Me.Detail1.ColumnSpacing = 0
		Me.Detail1.Height = 0.2291667!
		Me.Detail1.Name = "Detail1"
		Me.Detail1.NewPage = DataDynamics.ActiveReports.NewPage.After
		Me.Detail1.Visible = false
		'
		'PageHeader1
		'
		Me.PageHeader1.Height = 0.25!
		Me.PageHeader1.Name = "PageHeader1"
		'
		'PageFooter1
		'
		Me.PageFooter1.Height = 0.25!
		Me.PageFooter1.Name = "PageFooter1"
		'
		'GroupHeader1
		'
		Me.GroupHeader1.Height = 0.25!
		Me.GroupHeader1.Name = "GroupHeader1"
		Me.GroupHeader1.NewPage = DataDynamics.ActiveReports.NewPage.Before
		'
		'GroupFooter1
		'
		Me.GroupFooter1.Height = 0.25!
		Me.GroupFooter1.Name = "GroupFooter1"
		Me.GroupFooter1.NewPage = DataDynamics.ActiveReports.NewPage.Before
		Me.GroupFooter1.Visible = false
		'
		'OrarioMensile_New
		'
		Me.MasterReport = false
		Me.PageSettings.PaperHeight = 11.69!
		Me.PageSettings.PaperWidth = 8.27!
		Me.PrintWidth = 7.864583!
		Me.Sections.Add(Me.PageHeader1)
		Me.Sections.Add(Me.GroupHeader1)
		Me.Sections.Add(Me.Detail1)
		Me.Sections.Add(Me.GroupFooter1)
		Me.Sections.Add(Me.PageFooter1)
		Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-family: Arial; font-style: normal; text-decoration: none; font-weight: normal; fo"& _ 
						"nt-size: 10pt; color: Black; ", "Normal"))
		Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-size: 16pt; font-weight: bold; ", "Heading1", "Normal"))
		Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-family: Times New Roman; font-size: 14pt; font-weight: bold; font-style: itali"& _ 
						"c; ", "Heading2", "Normal"))
		Me.StyleSheet.Add(New DDCssLib.StyleSheetRule("font-size: 13pt; font-weight: bold; ", "Heading3", "Normal"))
		CType(Me, System.ComponentModel.ISupportInitialize).EndInit
	End Sub
End Class
