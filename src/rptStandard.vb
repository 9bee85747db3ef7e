' The DIPENDENTI and COMMESSE list report. Its layout is built at run time in ReportStart, like
' OrarioMensile_New's: a page header with the company and the date, then one column per clsCampoReport of
' CampiReport, in list order, headed by DescrizioniInLingua(LabelIndex) and bound to its DataField of
' dtDetails, one detail row per row of dtDetails.
''' <summary>
''' How rptStandard prints a field: Standard prints the value as text, Immagine the picture whose file name is
''' the value, under PathImages (nothing when the file is missing).
''' </summary>
Public Enum TipoCampoReport
    Standard
    Immagine
End Enum

Public Class rptStandard
    Inherits DataDynamics.ActiveReports.ActiveReport3
    Private Const AltezzaImmagine As Single = 0.6F
    Private WithEvents PageHeader1 As New DataDynamics.ActiveReports.PageHeader
    Private WithEvents Detail1 As New DataDynamics.ActiveReports.Detail
    Private ReadOnly PageStd As New DataDynamics.ActiveReports.Document.Page
    ''' <summary>
    ''' Every field gets a text box bound to its DataField; an Immagine field hides it and shows a picture of
    ''' the file that it names.
    ''' </summary>
    Private ReadOnly TxtCampi As New Dictionary(Of clsCampoReport, DataDynamics.ActiveReports.TextBox)
    Private ReadOnly ImgCampi As New Dictionary(Of clsCampoReport, DataDynamics.ActiveReports.Picture)

    Public Property ConfigurazioniSoftware As Configurazioni.ConfigurazioniSoftware
    Public Property dtDetails As DataTable
    Public Property PathImages As String = String.Empty
    Public Property CampiReport As List(Of clsCampoReport)

    Public Sub New()
        Sections.Add(PageHeader1)
        Sections.Add(Detail1)
    End Sub

    Private Function AddLabel(ByVal Testo As String, ByVal Left As Single, ByVal Top As Single, ByVal Stile As FontStyle) As DataDynamics.ActiveReports.Label
        Dim Etichetta As New DataDynamics.ActiveReports.Label With {.Text = Testo, .Left = Left, .Top = Top,
            .Font = New Drawing.Font(PageStd.Font.Name, PageStd.Font.Size, Stile, GraphicsUnit.Point)}
        Etichetta.Width = PageStd.MeasureText(Testo).Width * 1.05F
        Etichetta.Height = PageStd.MeasureText(Testo).Height
        PageHeader1.Controls.Add(Etichetta)
        Return Etichetta
    End Function

    Private Sub rptStandard_ReportStart(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ReportStart
        PageStd.Font = New Drawing.Font("Arial", 10, FontStyle.Regular, GraphicsUnit.Point)
        Document.Printer.PaperKind = Drawing.Printing.PaperKind.A4
        PageSettings.PaperWidth = 8.27F
        PageSettings.PaperHeight = 11.69F
        PageSettings.Margins.Top = CmToInch(1.5F)
        PageSettings.Margins.Bottom = CmToInch(1.5F)
        PageSettings.Margins.Right = CmToInch(0.5F)
        PageSettings.Margins.Left = CmToInch(0.5F)
        PrintWidth = PageSettings.PaperWidth - PageSettings.Margins.Right - PageSettings.Margins.Left
        '
        Dim txtAziendaRagioneSociale = AddLabel(ConfigurazioniSoftware.CurrentUser.RagioneSociale, CmToInch(0.2F), CmToInch(0.2F), FontStyle.Regular)
        AddLabel(ConfigurazioniSoftware.CurrentUser.PartitaIva, txtAziendaRagioneSociale.Left + txtAziendaRagioneSociale.Width + CmToInch(0.2F), txtAziendaRagioneSociale.Top, FontStyle.Regular)
        Dim txtTitoloStampa = AddLabel(ConfigurazioniSoftware.Constants.Application.NomeSoftware, txtAziendaRagioneSociale.Left, txtAziendaRagioneSociale.Top + txtAziendaRagioneSociale.Height + CmToInch(0.2F), FontStyle.Regular)
        Dim txtData = AddLabel(Now.Date.ToShortDateString, 0, txtTitoloStampa.Top, FontStyle.Regular)
        txtData.Left = PrintWidth - txtData.Width
        '
        Dim TopTitoli As Single = txtTitoloStampa.Top + txtTitoloStampa.Height + CmToInch(0.3F)
        Dim Larghezza As Single = PrintWidth / Math.Max(CampiReport.Count, 1)
        Dim Left As Single = 0
        Detail1.Height = 0.25F
        For Each Campo In CampiReport
            With AddLabel(ConfigurazioniSoftware.DescrizioniInLingua(Campo.LabelIndex), Left, TopTitoli, FontStyle.Bold)
                .Width = Larghezza
            End With
            Dim Testo As New DataDynamics.ActiveReports.TextBox With {.DataField = Campo.DataField, .Left = Left, .Top = CmToInch(0.1F), .Width = Larghezza, .Font = PageStd.Font}
            Detail1.Controls.Add(Testo)
            TxtCampi.Add(Campo, Testo)
            If Campo.Tipo = TipoCampoReport.Immagine Then
                Testo.Visible = False
                Dim Immagine As New DataDynamics.ActiveReports.Picture With {.Left = Left, .Top = Testo.Top, .Width = Math.Min(Larghezza, AltezzaImmagine), .Height = AltezzaImmagine}
                Detail1.Controls.Add(Immagine)
                ImgCampi.Add(Campo, Immagine)
                Detail1.Height = AltezzaImmagine + CmToInch(0.2F)
            End If
            Left += Larghezza
        Next
        PageHeader1.Controls.Add(New DataDynamics.ActiveReports.Line With {.X1 = 0, .X2 = PrintWidth, .Y1 = TopTitoli + 0.22F, .Y2 = TopTitoli + 0.22F})
        PageHeader1.Height = TopTitoli + 0.3F
        DataSource = dtDetails
    End Sub

    ''' <summary>
    ''' A field without a value (empty or DBNull) is left out of the row when SuppressIfNoValue, and kept,
    ''' empty, otherwise; an Immagine field shows the picture of the file that its value names.
    ''' </summary>
    Private Sub Detail1_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles Detail1.Format
        For Each Campo In CampiReport
            Dim Testo = TxtCampi(Campo)
            Dim Mostra As Boolean = Not (Campo.SuppressIfNoValue AndAlso Testo.Text.Length = 0)
            If Campo.Tipo = TipoCampoReport.Immagine Then
                ImgCampi(Campo).Image = If(Testo.Text.Length = 0, Nothing, New ImageClass(IO.Path.Combine(PathImages, Testo.Text)).Image)
                ImgCampi(Campo).Visible = Mostra
            Else
                Testo.Visible = Mostra
            End If
        Next
    End Sub
End Class
