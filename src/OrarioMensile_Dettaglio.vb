' Builds the monthly timetable layout at run time on top of the designer sections. ReportStart
' must run after the caller has set ConfigurazioniSoftware, OrariTxtCollection and
' OrariTotaliCollection. It places the day fields, then walks the loaded schedule configurations.
' For each code found in OrariTxtCollection it adds a header title, positions the caller's detail
' textbox, writes a footer total and draws three separator lines. The print-time handlers share
' the lists filled there: GroupHeader1_BeforePrint stretches the title separators, and
' Detail1_Format then Detail1_BeforePrint size each row around its optional note.
Public Class OrarioMensile_Dettaglio
    Private Const ColonneDiStampaMin As Integer = 4                        'colonne minime da stampare nella griglia
    ''' <summary>
    ''' Detail textboxes supplied by the caller, keyed by schedule code. Only codes present here get
    ''' a column, and each such code must also be a key of OrariTotaliCollection, or the footer
    ''' lookup throws KeyNotFoundException.
    ''' </summary>
    Public OrariTxtCollection As Dictionary(Of Double, DataDynamics.ActiveReports.TextBox)
    ''' <summary>
    ''' Per-code totals, read only in ReportStart to build the footer text of each column.
    ''' </summary>
    Public OrariTotaliCollection As Dictionary(Of Double, Configurazioni.OrariTotaliClass)
    Private ReadOnly GestioneOrariConfigurazione As New Configurazioni.OrariConfigurazione
    ''' <summary>
    ''' Holds only the Arial 10 regular font. Every created control copies it, and the bold ones are
    ''' rebuilt from its name and size.
    ''' </summary>
    Private ReadOnly PageStd As New DataDynamics.ActiveReports.Document.Page
    ''' <summary>
    ''' Header titles kept so that GroupHeader1_BeforePrint can find the tallest one.
    ''' </summary>
    Private ReadOnly OrariLblCollection As New List(Of DataDynamics.ActiveReports.TextBox)
    ''' <summary>
    ''' Title separators whose Y2 is set at print time in GroupHeader1_BeforePrint; the detail list
    ''' below is handled the same way in Detail1_BeforePrint.
    ''' </summary>
    Private ReadOnly lineTitleSepCollection As New List(Of DataDynamics.ActiveReports.Line)
    Private ReadOnly lineTxtSepCollection As New List(Of DataDynamics.ActiveReports.Line)
    Private ReadOnly lblGiornoText As New DataDynamics.ActiveReports.Label
    Private ReadOnly lblGiornoDescrizione As New DataDynamics.ActiveReports.TextBox
    Private ReadOnly lblGiorno As New DataDynamics.ActiveReports.TextBox
    Private ReadOnly txtNote As New DataDynamics.ActiveReports.TextBox

    Public Property ConfigurazioniSoftware As Configurazioni.ConfigurazioniSoftware

    ''' <summary>
    ''' OrariTxtCollection and OrariTotaliCollection must already be assigned. A missing
    ''' OrariTxtCollection fails at its Count with a NullReferenceException.
    ''' </summary>
    Private Sub OrarioMensile_Dettaglio_ReportStart(ByVal sender As Object, ByVal e As EventArgs) Handles Me.ReportStart
        PageStd.Font = New Drawing.Font("Arial", 10, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point)
        GestioneOrariConfigurazione.ConfigurazioniSoftware = ConfigurazioniSoftware

        ShapeDipendente.Left = 0
        ' Computed from PrintWidth as it stands before the orientation switch below. The border
        ' lines, the note width and every column width derive from this shape width.
        ShapeDipendente.Width = PrintWidth - CmToInch(0.2)
        txtDipendente.Width = ShapeDipendente.Width - txtDipendente.Left - CmToInch(0.1)
        With LineDettaglioSX
            .X1 = ShapeDipendente.Left
            .X2 = .X1
            .Y1 = 0
        End With
        With LineDettaglioDX
            .X1 = ShapeDipendente.Left + ShapeDipendente.Width
            .X2 = .X1
            .Y1 = LineDettaglioSX.Y1
        End With
        With lineTitoli
            .X1 = ShapeDipendente.Left
            .X2 = ShapeDipendente.Left + ShapeDipendente.Width
        End With
        'Label giorno descrizione
        With lblGiornoDescrizione
            .Left = CmToInch(0.2)
            .Top = CmToInch(0.1)
            .DataField = "GiornoDescrizione"
            .Width = PrintWidth * 0.12
            .Font = PageStd.Font
        End With
        Detail1.Controls.Add(lblGiornoDescrizione)
        'label giorno
        With lblGiorno
            .Left = lblGiornoDescrizione.Left + lblGiornoDescrizione.Width
            .Top = lblGiornoDescrizione.Top
            .Alignment = DataDynamics.ActiveReports.TextAlignment.Center
            .DataField = "Giorno"
            .Width = lblGiornoDescrizione.Width / 3
            .Font = PageStd.Font
        End With
        Detail1.Controls.Add(lblGiorno)
        'TxtNote
        With txtNote
            .Left = lblGiornoDescrizione.Left
            ' Keeps the same margin on both sides: the right border position minus twice the left
            ' offset.
            .Width = LineDettaglioDX.X1 - (txtNote.Left * 2)
            .DataField = "Note"
            .Font = PageStd.Font
            .ForeColor = Drawing.Color.Red
        End With
        Detail1.Controls.Add(txtNote)
        'Label intestazione giorno
        With lblGiornoText
            .Left = lblGiornoDescrizione.Left
            ' The title row starts just below the employee shape, and the column titles reuse this
            ' Top.
            .Top = ShapeDipendente.Top + ShapeDipendente.Height + CmToInch(0.1)
            .Text = ConfigurazioniSoftware.DescrizioniInLingua(302)
            .Width = lblGiorno.Left + lblGiorno.Width
            .Font = New Drawing.Font(PageStd.Font.Name, PageStd.Font.Size, Drawing.FontStyle.Bold)
        End With
        GroupHeader1.Controls.Add(lblGiornoText)
        'Lables, textbox totali
        Dim Left As Single = lblGiorno.Left + lblGiorno.Width
        ' Sets the column count to the larger of 4 and the number of codes. With 3 codes it is 4;
        ' with 10 codes it is 10.
        Dim ColonneDiStampa As Integer = ColonneDiStampaMin
        If OrariTxtCollection.Count > ColonneDiStampa Then
            ColonneDiStampa = OrariTxtCollection.Count
        End If
        ' Nine or more columns switch to landscape, and PrintWidth takes the paper's long side
        ' (PaperHeight, 11.69 from the designer).
        If ColonneDiStampa > 8 Then
            PageSettings.Orientation = DataDynamics.ActiveReports.Document.PageOrientation.Landscape
            PrintWidth = PageSettings.PaperHeight
        Else
            PageSettings.Orientation = DataDynamics.ActiveReports.Document.PageOrientation.Portrait
            PrintWidth = PageSettings.PaperWidth
        End If
        ' Column order follows the order of the loaded configurations, not the dictionary.
        ' Configurations without a key are skipped and do not advance Left.
        For Each Orario As Configurazioni.OrarioConfigurazioneClass In GestioneOrariConfigurazione.Load("", False, True, False, False)
            If OrariTxtCollection.ContainsKey(Orario.Codice) Then
                'Label
                Dim Controllo As New DataDynamics.ActiveReports.TextBox
                With Controllo
                    .Left = Left
                    .Top = lblGiornoText.Top
                    .Alignment = DataDynamics.ActiveReports.TextAlignment.Center
                    ' Splits the space right of the day column, less the left margin, evenly. For
                    ' example, 4.8 of space with ColonneDiStampa 4 gives 1.2 per column. With only
                    ' 3 codes the fourth slot stays empty.
                    .Width = (ShapeDipendente.Width - lblGiorno.Left - lblGiorno.Width - lblGiornoDescrizione.Left) / ColonneDiStampa
                    .Text = Orario.Descrizione
                    .Font = New Drawing.Font(PageStd.Font.Name, PageStd.Font.Size, Drawing.FontStyle.Bold)
                End With
                GroupHeader1.Controls.Add(Controllo)
                OrariLblCollection.Add(Controllo)
                'Textbox
                With OrariTxtCollection(Orario.Codice)
                    .Top = lblGiornoDescrizione.Top
                    .Left = Controllo.Left
                    .Width = Controllo.Width
                    ' The caller's textbox takes the title's Left and Width, so its values sit
                    ' under their title.
                    Detail1.Controls.Add(OrariTxtCollection(Orario.Codice))
                End With
                'totale
                Dim TxtTotali As New DataDynamics.ActiveReports.TextBox
                With TxtTotali
                    .Left = Controllo.Left
                    .Top = CmToInch(0.1)
                    .Alignment = DataDynamics.ActiveReports.TextAlignment.Center
                    .Width = Controllo.Width
                    ' Hours win over days. Ore 7 and Minuti 30 give "7", text 304, "30". Ore 0 and
                    ' Minuti 15 give "0", text 304, "15". Only when both are 0 is Giorni used: 2
                    ' gives "2" and text 318. If everything is 0 the text stays empty.
                    If OrariTotaliCollection(Orario.Codice).Ore > 0 OrElse OrariTotaliCollection(Orario.Codice).Minuti > 0 Then
                        .Text = OrariTotaliCollection(Orario.Codice).Ore & " " & ConfigurazioniSoftware.DescrizioniInLingua(304)
                        If OrariTotaliCollection(Orario.Codice).Minuti > 0 Then
                            .Text &= " " & OrariTotaliCollection(Orario.Codice).Minuti
                        End If
                    Else
                        If OrariTotaliCollection(Orario.Codice).Giorni > 0 Then
                            .Text = OrariTotaliCollection(Orario.Codice).Giorni & " " & ConfigurazioniSoftware.DescrizioniInLingua(318)
                        End If
                    End If
                    .Font = New Drawing.Font(PageStd.Font.Name, PageStd.Font.Size, Drawing.FontStyle.Bold)
                End With
                GroupFooter1.Controls.Add(TxtTotali)
                'Disegna line separatore
                Dim lineHead As New DataDynamics.ActiveReports.Line
                With lineHead
                    ' Placed a small step right of the column's start. Its Y2 is left for
                    ' GroupHeader1_BeforePrint because the title height is known only then.
                    .X1 = Left + CmToInch(0.05)
                    .X2 = .X1
                    .Y1 = lineTitoli.Y1
                    .AnchorBottom = False
                End With
                GroupHeader1.Controls.Add(lineHead)
                lineTitleSepCollection.Add(lineHead)
                Dim lineDetail As New DataDynamics.ActiveReports.Line
                With lineDetail
                    .X1 = lineHead.X1
                    .X2 = .X1
                    ' Its Y2 depends on whether the row has a note, so Detail1_BeforePrint sets it
                    ' for each row.
                    .Y1 = 0
                End With
                Detail1.Controls.Add(lineDetail)
                lineTxtSepCollection.Add(lineDetail)
                Dim lineFoot As New DataDynamics.ActiveReports.Line
                With lineFoot
                    .X1 = lineHead.X1
                    .X2 = .X1
                    .Y1 = 0
                    ' Footer separators have a fixed height: the height of the totals shape.
                    .Y2 = ShapeTotali.Height
                End With
                GroupFooter1.Controls.Add(lineFoot)
                'aggiorna left riga successiva
                Left = Controllo.Left + Controllo.Width
            End If
        Next
        ' With fewer than four codes, the unused slots stay empty up to the right border. The last
        ' filled column therefore gets its own closing separator at the current Left.
        If OrariTxtCollection.Count < ColonneDiStampaMin Then
            ' Disegna line separatore
            Dim lineHead As New DataDynamics.ActiveReports.Line
            With lineHead
                .X1 = Left + CmToInch(0.05)
                .X2 = .X1
                .Y1 = lineTitoli.Y1
                .AnchorBottom = False
            End With
            GroupHeader1.Controls.Add(lineHead)
            lineTitleSepCollection.Add(lineHead)
            Dim lineDetail As New DataDynamics.ActiveReports.Line
            With lineDetail
                .X1 = lineHead.X1
                .X2 = .X1
                .Y1 = 0
                .AnchorBottom = True
            End With
            Detail1.Controls.Add(lineDetail)
            lineTxtSepCollection.Add(lineDetail)
            Dim lineFoot As New DataDynamics.ActiveReports.Line
            With lineFoot
                .X1 = lineHead.X1
                .X2 = .X1
                .Y1 = 0
                .Y2 = ShapeTotali.Height
            End With
            GroupFooter1.Controls.Add(lineFoot)
        End If
        'Shape totali
        With ShapeTotali
            .Left = ShapeDipendente.Left
            .Top = 0
            .Width = ShapeDipendente.Width
        End With
        'Label totale giornaliero
        Dim LabelTotGiornaliero As New DataDynamics.ActiveReports.Label
        With LabelTotGiornaliero
            .Top = CmToInch(0.1)
            .Left = lblGiornoText.Left
            .Width = lblGiornoText.Width
            .Text = ConfigurazioniSoftware.DescrizioniInLingua(303)
            .Font = New Drawing.Font(PageStd.Font.Name, PageStd.Font.Size, Drawing.FontStyle.Bold)
        End With
        GroupFooter1.Controls.Add(LabelTotGiornaliero)
    End Sub
    ''' <summary>
    ''' Title text can wrap, so the heights are read here. The employee shape grows to cover the
    ''' tallest title, and each title separator reaches its bottom. With no titles, MaxHeight stays 0
    ''' and the shape ends at the title row's Top.
    ''' </summary>
    Private Sub GroupHeader1_BeforePrint(ByVal sender As Object, ByVal e As EventArgs) Handles GroupHeader1.BeforePrint
        Dim MaxHeight As Single = 0
        For Each Control As DataDynamics.ActiveReports.TextBox In OrariLblCollection
            If Control.Height > MaxHeight Then
                MaxHeight = Control.Height
            End If
        Next
        ShapeDipendente.Height = lblGiornoText.Top + MaxHeight
        For Each Sep As DataDynamics.ActiveReports.Line In lineTitleSepCollection
            Sep.Y2 = ShapeDipendente.Height
        Next
    End Sub
    ''' <summary>
    ''' Detail1_Format has already run for this row, so txtNote.Visible and txtNote.Top are current.
    ''' Separators stop above a note so that it spans the columns unbroken; otherwise they run to
    ''' the section's height.
    ''' </summary>
    Private Sub Detail1_BeforePrint(ByVal sender As Object, ByVal e As EventArgs) Handles Detail1.BeforePrint
        If txtNote.Visible Then
            For Each Sep As DataDynamics.ActiveReports.Line In lineTxtSepCollection
                Sep.Y2 = txtNote.Top
            Next
        Else
            For Each Sep As DataDynamics.ActiveReports.Line In lineTxtSepCollection
                Sep.Y2 = Detail1.Height
            Next
        End If
    End Sub
    Private Sub Detail1_Format(ByVal sender As Object, ByVal e As EventArgs) Handles Detail1.Format
        ' A non-empty note goes just below the day line, and the section grows to fit it. An empty
        ' note is hidden and the section ends again below the day line, so Detail1_BeforePrint lets
        ' the separators run to the section's height.
        If txtNote.Text.Length > 0 Then
            txtNote.Top = lblGiornoDescrizione.Top + lblGiornoDescrizione.Height + CmToInch(0.05)
            Detail1.Height = txtNote.Top + txtNote.Height
            txtNote.Visible = True
        Else
            Detail1.Height = lblGiornoDescrizione.Top + lblGiornoDescrizione.Height
            txtNote.Visible = False
        End If
    End Sub
End Class
