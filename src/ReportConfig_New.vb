Imports System.Windows.Forms
Imports FunzioniComuni
Imports Configurazioni


Public Class ReportConfig_New

    Inherits MyForm


#Region "Variabili"
    ''' <summary>
    ''' Video is the first member and so the default value of TipoDiStampa; Stampante makes Load
    ''' print the report directly and never show the viewer.
    ''' </summary>
    Public Enum valTipoDiStampa
        Video
        Stampante
    End Enum
#End Region


#Region "Proprieta'"
    Private _ConfigurazioniSoftware As Configurazioni.ConfigurazioniSoftware


    Public Property ConfigurazioniSoftware() As Configurazioni.ConfigurazioniSoftware
        Get
            Return _ConfigurazioniSoftware
        End Get
        Set(ByVal value As Configurazioni.ConfigurazioniSoftware)
            _ConfigurazioniSoftware = value
        End Set
    End Property

    Private _ReportName As String


    Public Property ReportName() As String
        Get
            Return _ReportName
        End Get
        Set(ByVal value As String)
            _ReportName = value
        End Set
    End Property

    ''' <summary>
    ''' The list is handed by reference to the report in Load, so callers fill it before the form is
    ''' loaded; it starts empty rather than Nothing.
    ''' </summary>
    Private _CampiReport As New List(Of clsCampoReport)

    Public Property CampiReport() As List(Of clsCampoReport)
        Get
            Return _CampiReport
        End Get
        Set(ByVal value As List(Of clsCampoReport))
            _CampiReport = value
        End Set
    End Property

    Private _PathImages As String = String.Empty

    Public Property PathImages() As String
        Get
            Return _PathImages
        End Get
        Set(ByVal value As String)
            _PathImages = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as an empty table, so a caller that never sets it still passes a non-null table to
    ''' the report.
    ''' </summary>
    Private _dtDetails As New DataTable
    Public Property dtDetails() As DataTable
        Get
            Return _dtDetails
        End Get
        Set(ByVal value As DataTable)
            _dtDetails = value
        End Set
    End Property

    ''' <summary>
    ''' -1 marks a month the caller has not set; only the monthly-hours reports read Mese and Anno.
    ''' </summary>
    Private _Mese As Integer = -1
    Public Property Mese() As Integer
        Get
            Return _Mese
        End Get
        Set(ByVal value As Integer)
            _Mese = value
        End Set
    End Property

    Private _Anno As Integer = -1
    Public Property Anno() As Integer
        Get
            Return _Anno
        End Get
        Set(ByVal value As Integer)
            _Anno = value
        End Set
    End Property
    Public TipoDiStampa As valTipoDiStampa
#End Region

    ''' <summary>
    ''' One viewer is created per form and is shown only in Video mode; in Stampante mode it stays
    ''' hidden and never receives a document.
    ''' </summary>
    Private ReadOnly rptViewer As New DataDynamics.ActiveReports.Viewer.Viewer


    Private Sub ReportConfig_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Kept hidden while the report is built; only the Video branch at the end makes the form
        ' visible again.
        Me.Visible = False

        Me.Controls.Add(rptViewer)
        rptViewer.Visible = False

        With rptViewer
            ' The viewer takes 70% of the working area, e.g. a 1920x1040 working area gives a
            ' 1344x728 viewer, and the form size is later derived from it.
            .Width = CInt(My.Computer.Screen.WorkingArea.Width * 0.7)
            .Height = CInt(My.Computer.Screen.WorkingArea.Height * 0.7)
        End With


        Call ConfigurazioniSoftware.DefinizioneObjStd(Me, "")

        ' The comparison ignores case; a name matching no Case builds no report, so in Video mode
        ' an empty viewer is shown.
        Select Case ReportName.ToUpper
            Case "DIPENDENTI"
                Me.Text = ConfigurazioniSoftware.DescrizioniInLingua(716) & " (" & ConfigurazioniSoftware.DescrizioniInLingua(1) & " " & ConfigurazioniSoftware.Constants.Application.Versione & ")"

                Dim rptStandard As New rptStandard
                rptStandard.ConfigurazioniSoftware = ConfigurazioniSoftware
                rptStandard.SetLicense("<ACTIVEREPORTS_LICENSE_KEY>")
                rptStandard.dtDetails = dtDetails
                rptStandard.PathImages = PathImages
                rptStandard.CampiReport = CampiReport
                ' The report runs before its Document is read, so printing or viewing always uses
                ' the finished pages.
                rptStandard.Run(False)

                If TipoDiStampa = valTipoDiStampa.Stampante Then
                    rptStandard.Document.Printer.PrinterSettings.Copies = 1
                    ' Prints one copy without showing a print dialog or progress dialog.
                    rptStandard.Document.Print(False, False)
                Else
                    rptViewer.Document = rptStandard.Document
                End If
            Case "COMMESSE"
                Me.Text = ConfigurazioniSoftware.DescrizioniInLingua(785) & " (" & ConfigurazioniSoftware.DescrizioniInLingua(1) & " " & ConfigurazioniSoftware.Constants.Application.Versione & ")"

                Dim rptStandard As New rptStandard
                rptStandard.ConfigurazioniSoftware = ConfigurazioniSoftware
                rptStandard.SetLicense("<ACTIVEREPORTS_LICENSE_KEY>")
                rptStandard.dtDetails = dtDetails
                rptStandard.PathImages = PathImages
                rptStandard.CampiReport = CampiReport
                rptStandard.Run(False)

                If TipoDiStampa = valTipoDiStampa.Stampante Then
                    rptStandard.Document.Printer.PrinterSettings.Copies = 1
                    rptStandard.Document.Print(False, False)
                Else
                    rptViewer.Document = rptStandard.Document
                End If

            ' Both monthly names share one report class and differ only in IsStampaCommessa; this
            ' report receives Mese and Anno but not dtDetails, PathImages or CampiReport.
            Case "ORARIO MENSILE", "ORARIO MENSILE COMMESSA"
                Me.Text = ConfigurazioniSoftware.DescrizioniInLingua(715) & " (" & ConfigurazioniSoftware.DescrizioniInLingua(1) & " " & ConfigurazioniSoftware.Constants.Application.Versione & ")"

                Dim rptStandard As New OrarioMensile_New
                With rptStandard
                    .ConfigurazioniSoftware = ConfigurazioniSoftware
                    .SetLicense("<ACTIVEREPORTS_LICENSE_KEY>")
                    .Mese = Mese
                    .Anno = Anno
                    If ReportName.ToUpper = "ORARIO MENSILE COMMESSA" Then
                        .IsStampaCommessa = True
                    Else
                        .IsStampaCommessa = False
                    End If
                    .Run(False)
                End With


                If TipoDiStampa = valTipoDiStampa.Stampante Then
                    rptStandard.Document.Printer.PrinterSettings.Copies = 1
                    rptStandard.Document.Print(False, False)
                Else
                    rptViewer.Document = rptStandard.Document
                End If

        End Select

        If TipoDiStampa <> valTipoDiStampa.Stampante Then
            ' Adds the viewer's offset on both sides plus a scaled margin, e.g. Left 10, viewer
            ' width 1344 and factor 1 give 10*2+1344+15 = 1379.
            Width = CInt((rptViewer.Left * 2) + rptViewer.Width + (15.0 * ConfigurazioniSoftware.Constants.Screen.Width_FattoreMoltiplicativo))
            Height = CInt((rptViewer.Top * 2) + rptViewer.Height + (35.0 * ConfigurazioniSoftware.Constants.Screen.Height_FattoreMoltiplicativo))
            Me.CenterToScreen()

            ConfigurazioniSoftware.DefinizioneObjStd(rptViewer, "")

            With rptViewer
                ' The PDF image is appended to the end of the list, so Count - 1 below is its
                ' index.
                .Toolbar.Images.Images.Add(ConfigurazioniSoftware.imlStandard.Images("PDF"))
                Dim pdfButton As New DataDynamics.ActiveReports.Toolbar.Button
                pdfButton.Caption = "PDF Export"
                pdfButton.ButtonStyle = DataDynamics.ActiveReports.Toolbar.ButtonStyle.PushButton
                ' 999 is the Id that Viewer_ToolClick matches to start the PDF export.
                pdfButton.Id = 999
                pdfButton.ImageIndex = rptViewer.Toolbar.Images.Images.Count - 1
                .Toolbar.Tools.Add(New DataDynamics.ActiveReports.Toolbar.Separator)
                .Toolbar.Tools.Add(pdfButton)

                ' The handler is attached here only, so the export button works only in Video
                ' mode; Load runs once per form, so it is not attached twice.
                AddHandler rptViewer.ToolClick, AddressOf Viewer_ToolClick

                rptViewer.Visible = True
                Me.Visible = True
            End With
        End If
    End Sub

    Private Sub ReportConfig_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' In Stampante mode the printing already happened in Load, so the form disposes itself on
        ' its first activation instead of staying open.
        If TipoDiStampa = valTipoDiStampa.Stampante Then Me.Dispose()
    End Sub

    ''' <summary>
    ''' Handles every toolbar click of the viewer but reacts only to the added PDF button; built-in
    ''' tools fall through the Select unchanged.
    ''' </summary>
    Private Sub Viewer_ToolClick(ByVal sender As Object, ByVal e As DataDynamics.ActiveReports.Toolbar.ToolClickEventArgs)
        Select Case e.Tool.Id
            Case 999
                Using sfd As New SaveFileDialog
                    With sfd
                        .Title = ConfigurazioniSoftware.DescrizioniInLingua(753)
                        ' Starts at the drive root of MainDirectory, e.g. C:\App\Data gives C:\.
                        .InitialDirectory = IO.Path.GetPathRoot(ConfigurazioniSoftware.MainDirectory)
                        .Filter = "Pdf File (.pdf)|*.pdf"

                        If .ShowDialog() = DialogResult.OK Then
                            ' Skips the export when no file name is returned, even after OK.
                            If Not .FileName = "" Then
                                Dim pdf As New DataDynamics.ActiveReports.Export.Pdf.PdfExport
                                ' Exports whatever document the viewer currently holds; if Export
                                ' throws, the confirmation below is not shown.
                                pdf.Export(rptViewer.Document, .FileName)
                                MessageBox.Show(ConfigurazioniSoftware.DescrizioniInLingua(162), ConfigurazioniSoftware.DescrizioniInLingua(ConfigurazioniSoftware.Constants.Messages.Attenzione), MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        End If
                    End With
                End Using
        End Select
    End Sub

End Class
