' Builds a monthly timesheet report at run time. ReportStart lays out the page header, binds
' hidden Detail text boxes to the current employee or job order, sets the data source and loads
' every hour entry of the month once into OrariInArchivio. The report groups on Codice. For each
' group, the group header's Format handler filters those entries for the current code and builds a
' DataTable with one row per day, adding columns per hour type as they occur. It then works out
' per-type and grand totals and hands the table, text boxes and totals to a new
' OrarioMensile_Dettaglio subreport placed in the header. ConfigurazioniSoftware, Mese and Anno
' must be set before the report runs, and IsStampaCommessa chooses between job-order and employee
' mode throughout.
Imports System.Linq
Imports System.Collections.Generic
Imports System.Globalization
Imports DataDynamics.ActiveReports
Imports DataDynamics.ActiveReports.Document
Imports System.Data
Imports Configurazioni
Public Class OrarioMensile_New
    ''' <summary>
    ''' Must be assigned before the report runs: ReportStart reads the company data, titles and
    ''' month names from it and passes it on to the four data helpers below.
    ''' </summary>
    Private _ConfigurazioniSoftware As ConfigurazioniSoftware
    Private ReadOnly GestioneDipendenti As New Dipendenti
    Private ReadOnly GestioneCommesse As New Commesse
    Private ReadOnly GestioneOre As New Ore
    Private ReadOnly GestioneOrariConfigurazione As New OrariConfigurazione
    ''' <summary>
    ''' Mese and Anno stay -1 until set. ReportStart and each group header build dates and day
    ''' counts from them, and Date.DaysInMonth throws for these defaults, so a valid month (1-12)
    ''' and year must be assigned first.
    ''' </summary>
    Private _Mese As Integer = -1
    Private _Anno As Integer = -1
    ''' <summary>
    ''' Turns on job-order mode, which switches the data source, the bound description field, the
    ''' header texts and which field of each hour entry (Commessa or Dipendente) is matched against
    ''' the group's Codice.
    ''' </summary>
    Private _IsStampaCommessa As Boolean = False
    ''' <summary>
    ''' Used only as a measuring surface: its font and MeasureText size the header labels, and its
    ''' font is reused for the generated hour-type text boxes.
    ''' </summary>
    Private ReadOnly PageStd As New DataDynamics.ActiveReports.Document.Page
    Private PageStdWidth As Single = 0
    ''' <summary>
    ''' Created once and added to GroupHeader1 in ReportStart; each group's Format handler replaces
    ''' its Report with a newly built detail subreport.
    ''' </summary>
    Private ReadOnly SubReportDettaglio As New DataDynamics.ActiveReports.SubReport
    ''' <summary>
    ''' Hidden Detail controls bound to the data source; the group header reads the current record's
    ''' Codice and description from them.
    ''' </summary>
    Private ReadOnly txtDipendenteCommessaDescrizione As New DataDynamics.ActiveReports.TextBox
    Private ReadOnly txtDipendenteCommessaCodice As New DataDynamics.ActiveReports.TextBox
    ''' <summary>
    ''' Every hour entry of the reported month, loaded once in ReportStart and then filtered in
    ''' memory for each group.
    ''' </summary>
    Private OrariInArchivio As New List(Of OraClass)
    '
    Property ConfigurazioniSoftware() As ConfigurazioniSoftware
        Get
            Return _ConfigurazioniSoftware
        End Get
        Set(ByVal value As ConfigurazioniSoftware)
            _ConfigurazioniSoftware = value
        End Set
    End Property
    Property Mese() As Integer
        Get
            Return _Mese
        End Get
        Set(ByVal value As Integer)
            _Mese = value
        End Set
    End Property
    Property Anno() As Integer
        Get
            Return _Anno
        End Get
        Set(ByVal value As Integer)
            _Anno = value
        End Set
    End Property
    Property IsStampaCommessa() As Boolean
        Get
            Return _IsStampaCommessa
        End Get
        Set(ByVal value As Boolean)
            _IsStampaCommessa = value
        End Set
    End Property
    '
    Private Sub OrarioMensile_New_ReportStart(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ReportStart
        PageStd.Font = New Drawing.Font("Arial", 10, FontStyle.Regular, GraphicsUnit.Point)
        Me.Document.Printer.PaperKind = Drawing.Printing.PaperKind.A4
        Me.PageSettings.Margins.Top = CmToInch(1.5F)
        Me.PageSettings.Margins.Bottom = CmToInch(1.5F)
        Me.PageSettings.Margins.Right = CmToInch(0.5F)
        Me.PageSettings.Margins.Left = CmToInch(0.5F)
        '
        PageStdWidth = Me.PageSettings.PaperWidth - Me.PageSettings.Margins.Right - Me.PageSettings.Margins.Left
        '
        Dim txtAziendaRagioneSociale As New DataDynamics.ActiveReports.Label
        ' Labels are created at run time, added to PageHeader1 and then sized from their measured
        ' text, widened by 5 or 10 percent to leave some slack.
        txtAziendaRagioneSociale.Top = CmToInch(0.2F)
        txtAziendaRagioneSociale.Left = CmToInch(0.2)

        txtAziendaRagioneSociale.Font = PageStd.Font
        txtAziendaRagioneSociale.Text = ConfigurazioniSoftware.CurrentUser.RagioneSociale
        PageHeader1.Controls.Add(txtAziendaRagioneSociale)
        txtAziendaRagioneSociale.Width = PageStd.MeasureText(txtAziendaRagioneSociale.Text).Width * 1.05
        txtAziendaRagioneSociale.Height = PageStd.MeasureText(txtAziendaRagioneSociale.Text).Height
        '
        Dim txtPartitaIva As New DataDynamics.ActiveReports.Label
        txtPartitaIva.Top = txtAziendaRagioneSociale.Top
        txtPartitaIva.Left = txtAziendaRagioneSociale.Left + txtAziendaRagioneSociale.Width + CmToInch(0.2F)
        txtPartitaIva.Font = PageStd.Font
        txtPartitaIva.Text = ConfigurazioniSoftware.CurrentUser.PartitaIva
        PageHeader1.Controls.Add(txtPartitaIva)
        txtPartitaIva.Width = PageStd.MeasureText(txtPartitaIva.Text).Width * 1.05
        txtPartitaIva.Height = PageStd.MeasureText(txtPartitaIva.Text).Height
        '
        Dim txtTitoloStampa As New DataDynamics.ActiveReports.Label
        txtTitoloStampa.Top = txtPartitaIva.Top + txtPartitaIva.Height + CmToInch(0.2F)
        txtTitoloStampa.Left = txtAziendaRagioneSociale.Left
        txtTitoloStampa.Font = PageStd.Font
        txtTitoloStampa.Text = ConfigurazioniSoftware.Constants.Application.NomeSoftware
        PageHeader1.Controls.Add(txtTitoloStampa)
        txtTitoloStampa.Width = PageStd.MeasureText(txtTitoloStampa.Text).Width * 1.1
        txtTitoloStampa.Height = PageStd.MeasureText(txtTitoloStampa.Text).Height
        '
        Dim txtData As New DataDynamics.ActiveReports.Label
        txtData.Top = txtTitoloStampa.Top
        txtData.Font = PageStd.Font
        txtData.Text = Now.Date.ToShortDateString
        PageHeader1.Controls.Add(txtData)
        txtData.Width = PageStd.MeasureText(txtData.Text).Width * 1.05
        txtData.Height = PageStd.MeasureText(txtData.Text).Height
        ' The date is right-aligned by placing its left edge one measured width before
        ' PageStdWidth, which is the paper width less both side margins.
        txtData.Left = PageStdWidth - txtData.Width
        '
        Dim txtTitoloPeriodoStampa As New DataDynamics.ActiveReports.Label
        With txtTitoloPeriodoStampa
            .Top = txtTitoloStampa.Top
            .Font = New Drawing.Font(PageStd.Font.Name, PageStd.Font.Size, FontStyle.Bold, GraphicsUnit.Point)
            .Width = txtData.Left - CmToInch(0.2F)
            .Alignment = TextAlignment.Right
            ' The period title is localized label 793 for job orders or 714 for employees,
            ' followed by the month name and the year.
            If IsStampaCommessa Then
                .Text = ConfigurazioniSoftware.DescrizioniInLingua(793) & " " & ConfigurazioniSoftware.FindMonthName(Mese) & " " & Anno.ToString
            Else
                .Text = ConfigurazioniSoftware.DescrizioniInLingua(714) & " " & ConfigurazioniSoftware.FindMonthName(Mese) & " " & Anno.ToString
            End If
        End With
        PageHeader1.Controls.Add(txtTitoloPeriodoStampa)
        '
        PageHeader1.Height = txtTitoloPeriodoStampa.Top + txtTitoloPeriodoStampa.Height
        '
        GestioneDipendenti.ConfigurazioniSoftware = ConfigurazioniSoftware
        ' The data helpers all receive the same configuration before any Load call below uses
        ' them.
        GestioneCommesse.ConfigurazioniSoftware = ConfigurazioniSoftware
        GestioneOre.ConfigurazioniSoftware = ConfigurazioniSoftware
        GestioneOrariConfigurazione.ConfigurazioniSoftware = ConfigurazioniSoftware
        '
        'Imposto i gruppi e il target
        GroupHeader1.DataField = "Codice"
        '
        'Creo il subreport e aggiunto la definizione degli orari giornalieri
        With SubReportDettaglio
            .Top = 0
            .Left = 0
        End With
        ' The subreport sits in the group header, so one detail table is printed per employee or
        ' job order, and the designer makes that header start a new page.
        GroupHeader1.Controls.Add(SubReportDettaglio)
        '
        'Aggiungo al dettaglio delle cartelle le textbox that are bound to archive fields
        With txtDipendenteCommessaCodice
            ' Codice is also the field the group breaks on, so this box holds the code of the
            ' group being formatted, which is compared with each hour entry.
            .DataField = "Codice"
            .Visible = False  'the text box contained by a group is not printed in detail
        End With
        Detail1.Controls.Add(txtDipendenteCommessaCodice)
        With txtDipendenteCommessaDescrizione
            ' The description field depends on the mode, Descrizione for job orders and
            ' NomeCompleto for employees; its text becomes the value shown in the subreport
            ' heading.
            If IsStampaCommessa Then
                .DataField = "Descrizione"
            Else
                .DataField = "NomeCompleto"
            End If
            .Visible = False  'the text box contained by a group is not printed in detail
        End With
        Detail1.Controls.Add(txtDipendenteCommessaDescrizione)
        '
        If IsStampaCommessa Then
            ' The data source decides what the groups are: job orders in job-order mode, employees
            ' otherwise. The month's hour entries are then loaded once, from the first to the last
            ' day of the month.
            Me.DataSource = GestioneCommesse.Load("Descrizione", True, False, Date.MinValue, False)
        Else
            Me.DataSource = GestioneDipendenti.Load("Cognome, Nome")
        End If
        'Carico ora che caricherà le ore del mese in tutta la memoria
        OrariInArchivio = GestioneOre.Load(New Date(Anno, Mese, 1, New GregorianCalendar), New Date(Anno, Mese, Date.DaysInMonth(Anno, Mese), New GregorianCalendar), True, 0, 0)
    End Sub
    ''' <summary>
    ''' Runs once per group and rebuilds all per-group state from scratch, so nothing computed here
    ''' carries over to the next employee or job order.
    ''' </summary>
    Private Sub GroupHeader1_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles GroupHeader1.Format
        '
        'Tabella comprendente il dettaglio giorno x giorno in verticale orizzonatle (1 linea = 1 giorno)
        Dim OrariTextBoxCollection As New Dictionary(Of Double, DataDynamics.ActiveReports.TextBox)
        ' Both dictionaries are keyed by hour-type code; the key 999999999 is reserved for the
        ' grand total, matching the fixed _999999999 columns below.
        Dim OrariTotaliCollection As New Dictionary(Of Double, OrariTotaliClass)
        '
        Dim myTable As New DataTable
        With myTable.Columns
            .Add("Giorno", GetType(System.Int32))
            .Add("GiornoDescrizione", GetType(System.String))
            .Add("Note", GetType(System.String))
            ' The _999999999 columns hold each day's total over all hour types; per-type columns
            ' are added later, only for the types that occur.
            .Add("Giorni_999999999", GetType(System.Double))
            .Add("Ore_999999999", GetType(System.Int32))
            .Add("Minuti_999999999", GetType(System.Int32))
            .Add("Orario_999999999", GetType(System.String))
        End With
        '
        'Create contatori
        Dim TotaleGiorniMese As Double = 0
        Dim TotaleOreMese As Integer = 0
        Dim TotaleMinutiMese As Integer = 0
        '
        'Ciclo su tutti i giorni del mese e carico la griglia
        Dim objSubReportDettaglio As OrarioMensile_Dettaglio
        ' One row per calendar day, so a month gives 28 to 31 rows even when nothing was worked;
        ' for each day the whole month's entry list is scanned.
        For NumGiorno As Integer = 1 To Date.DaysInMonth(Anno, Mese)
            Dim myrow As DataRow = myTable.Rows.Add()
            myrow("Giorno") = NumGiorno
            myrow("GiornoDescrizione") = ConfigurazioniSoftware.GetDayName(New Date(Anno, Mese, NumGiorno, New GregorianCalendar))
            myrow("Giorni_999999999") = 0
            myrow("Ore_999999999") = 0
            myrow("Minuti_999999999") = 0
            '
            'Colleziono tutti gli orari di lavoro effettuato dal dipendente caricato in OrariInArchivio
            Dim NumDipendente As Integer = 0
            For Each Ora In OrariInArchivio
                If IsStampaCommessa Then
                    NumDipendente = Ora.Commessa
                Else
                    NumDipendente = Ora.Dipendente
                End If
                ' An entry counts when it falls on this day and its employee or job-order code
                ' equals the current group's Codice; DirectCast requires the bound value to be a
                ' boxed Integer.
                If Not txtDipendenteCommessaCodice.Value Is Nothing AndAlso Ora.Giorno = NumGiorno AndAlso NumDipendente = DirectCast(txtDipendenteCommessaCodice.Value, Integer) Then
                    If Ora.Note.Length > 0 Then
                        If myrow("Note") Is System.DBNull.Value Then
                            myrow("Note") = Ora.Note
                        Else
                            ' A new note is appended unless the notes so far already hold it, with
                            ' " + " added around both. Example: stored "A + B" and new "A" is
                            ' skipped; stored "A" and new "B" gives "A + B".
                            If Not String.Concat(" + ", myrow("Note").ToString, " + ").Contains(String.Concat(" + ", Ora.Note, " + ")) Then
                                ' The separator is added only when the stored notes are not blank.
                                If myrow("Note").ToString.Trim.Length > 0 Then myrow("Note") = myrow("Note").ToString & " + "
                                myrow("Note") = myrow("Note").ToString & Ora.Note
                            End If
                        End If
                    End If
                    ''
                    'Cerco il tipo di ora. Se è un tipo che non ha orari lo skip (salvo per le note).
                    Dim Orario As OrarioConfigurazioneClass = GestioneOrariConfigurazione.GetOrarioConfigura_ByID(Ora.CodiceOrario)
                    ' Day-based types count only with Giorni above zero, while hour-based types
                    ' count with hours, minutes or a note. Entries that fail this test still reach
                    ' the day and month totals below.
                    If (Orario.HasGiorniDefinition AndAlso Ora.Giorni > 0) OrElse (Not Orario.HasGiorniDefinition AndAlso (Ora.Ore > 0 OrElse Ora.Minuti > 0 OrElse Ora.Note.Length > 0)) Then
                        '
                        If Not OrariTextBoxCollection.ContainsKey(Ora.CodiceOrario) Then
                            'Questo è il testo dell'orario. Lo rendo uniforme a quello del dettaglio
                            Dim objTextBox As New DataDynamics.ActiveReports.TextBox
                            ' The first qualifying entry of a type creates its text box, its four
                            ' columns and its totals object, and later entries of that type reuse
                            ' them; rows built earlier hold DBNull in the new columns.
                            With objTextBox
                                .Alignment = TextAlignment.Center
                                .DataField = "Orario_" & Ora.CodiceOrario.ToString
                                .Font = PageStd.Font
                            End With
                            OrariTextBoxCollection.Add(Ora.CodiceOrario, objTextBox)
                            '
                            myTable.Columns.Add("Orario_" & Ora.CodiceOrario.ToString, GetType(System.String))
                            myTable.Columns.Add("Giorni_" & Ora.CodiceOrario.ToString, GetType(System.Double))
                            myTable.Columns.Add("Ore_" & Ora.CodiceOrario.ToString, GetType(System.Int32))
                            myTable.Columns.Add("Minuti_" & Ora.CodiceOrario.ToString, GetType(System.Int32))
                            OrariTotaliCollection.Add(Ora.CodiceOrario, New OrariTotaliClass)
                        End If
                        '
                        If Orario.HasGiorniDefinition Then
                            ' Columns added partway through the month start as DBNull, so each
                            ' cell is set to zero before its first addition.
                            If myrow("Giorni_" & Ora.CodiceOrario.ToString) Is System.DBNull.Value Then myrow("Giorni_" & Ora.CodiceOrario.ToString) = 0
                            myrow("Giorni_" & Ora.CodiceOrario.ToString) = CDbl(myrow("Giorni_" & Ora.CodiceOrario.ToString)) + Ora.Giorni
                            OrariTotaliCollection(Ora.CodiceOrario).Giorni += Ora.Giorni
                        Else
                            If myrow("Ore_" & Ora.CodiceOrario.ToString) Is System.DBNull.Value Then myrow("Ore_" & Ora.CodiceOrario.ToString) = 0
                            If myrow("Minuti_" & Ora.CodiceOrario.ToString) Is System.DBNull.Value Then myrow("Minuti_" & Ora.CodiceOrario.ToString) = 0
                            ' Hours and minutes are summed separately here and are only normalized
                            ' when the text is built.
                            myrow("Ore_" & Ora.CodiceOrario.ToString) = CDbl(myrow("Ore_" & Ora.CodiceOrario.ToString)) + Ora.Ore
                            OrariTotaliCollection(Ora.CodiceOrario).Ore += Ora.Ore
                            If Ora.Minuti > 0 Then
                                myrow("Minuti_" & Ora.CodiceOrario.ToString) = CDbl(myrow("Minuti_" & Ora.CodiceOrario.ToString)) + Ora.Minuti
                                OrariTotaliCollection(Ora.CodiceOrario).Minuti += Ora.Minuti
                            End If
                        End If
                    End If
                    ' Day and month totals take every matching entry whatever its type, adding its
                    ' days, hours and minutes alike.
                    myrow("Giorni_999999999") = DirectCast(myrow("Giorni_999999999"), Double) + Ora.Giorni
                    myrow("Ore_999999999") = DirectCast(myrow("Ore_999999999"), Integer) + Ora.Ore
                    myrow("Minuti_999999999") = DirectCast(myrow("Minuti_999999999"), Integer) + Ora.Minuti
                    TotaleGiorniMese += Ora.Giorni
                    TotaleOreMese += Ora.Ore
                    TotaleMinutiMese += Ora.Minuti
                End If
            Next
        Next
        '
        If OrariTotaliCollection.Count > 0 Then
            'Aggiungo il totale dei totali generali
            OrariTotaliCollection.Add(999999999, New OrariTotaliClass)
            ' The grand total is added only when at least one type qualified, so a group with no
            ' usable entries keeps both collections empty.
            OrariTotaliCollection(999999999).CodiceOrario = 999999999
            OrariTotaliCollection(999999999).Giorni = TotaleGiorniMese
            OrariTotaliCollection(999999999).Ore = TotaleOreMese
            OrariTotaliCollection(999999999).Minuti = TotaleMinutiMese
            Dim objTextBox As New DataDynamics.ActiveReports.TextBox
            With objTextBox
                .Alignment = TextAlignment.Center
                .DataField = "Orario_999999999"
                .Font = PageStd.Font
            End With
            OrariTextBoxCollection.Add(999999999, objTextBox)
        End If
        '
        'Faccio girare tutte le righe e rimuovo le ore se ci sono i minuti, e l'eventuali totali
        For Each CodiceOrario As Integer In OrariTotaliCollection.Keys
            ' Minutes are carried into hours by whole division: 135 minutes becomes 2 more hours
            ' and 15 minutes.
            Dim OreInMinuti As Integer = CInt(Math.Floor(OrariTotaliCollection(CodiceOrario).Minuti / 60))
            OrariTotaliCollection(CodiceOrario).Ore += OreInMinuti
            OrariTotaliCollection(CodiceOrario).Minuti = OrariTotaliCollection(CodiceOrario).Minuti - (OreInMinuti * 60)
            '
            'Compongo l'orario finale
            Dim myCodice As String = CodiceOrario.ToString
            ' For each code every row is scanned column by column; the lower-cased column name
            ' selects the days case or the hours case for that code, which fills its Orario_ text.
            For Each Riga As DataRow In myTable.Rows
                For Each Colonna As DataColumn In myTable.Columns
                    Select Case Colonna.ColumnName.ToLower
                        Case "giorni_" & myCodice
                            Dim Giorni As Double = 0
                            If Not Riga("Giorni_" & myCodice) Is DBNull.Value Then Giorni += CDbl(Riga("Giorni_" & myCodice))
                            ' Days print as the number in the current culture's format followed by
                            ' localized label 318; zero or missing days leave the cell empty.
                            If Giorni > 0 Then Riga("Orario_" & myCodice) = CDbl(Riga("Giorni_" & myCodice)).ToString & " " & ConfigurazioniSoftware.DescrizioniInLingua(318)
                        Case "ore_" & myCodice
                            Dim Ore As Integer = 0
                            Dim Minuti As Integer = 0
                            If Not Riga("Ore_" & myCodice) Is DBNull.Value Then Ore += CInt(Riga("Ore_" & myCodice))
                            If Not Riga("Minuti_" & myCodice) Is DBNull.Value Then Minuti = CInt(Riga("Minuti_" & myCodice))
                            ' Per-row minutes are carried the same way: 1 hour and 90 minutes
                            ' becomes "2", label 304, then "30", and the minutes part is left out
                            ' when it is zero.
                            Dim ore1 As Integer = CInt(Math.Floor(Minuti / 60))
                            Ore += ore1
                            Minuti = Minuti - (ore1 * 60)
                            If Ore > 0 OrElse Minuti > 0 Then
                                ' For code 999999999 both cases run, and since Ore_ comes after
                                ' Giorni_ in column order, a day with both days and hours ends
                                ' with the hours text.
                                Riga("Orario_" & myCodice) = Ore.ToString & " " & ConfigurazioniSoftware.DescrizioniInLingua(304)
                                If Minuti > 0 Then Riga("Orario_" & myCodice) = Riga("Orario_" & myCodice).ToString & " " & Minuti.ToString
                            End If
                    End Select
                Next
            Next
        Next
        '
        Me.PrintWidth = Me.PageSettings.PaperWidth - (Me.PageSettings.Margins.Left + Me.PageSettings.Margins.Right)
        '
        Me.GroupHeader1.Visible = True
        ' No text boxes means no qualifying entries for this group, so the header and its
        ' subreport are hidden; Visible is set back to True just before because the same section
        ' serves every group.
        If OrariTextBoxCollection.Count = 0 Then
            'In questo caso non ci sono dati
            Me.LayoutAction = LayoutAction.PrintSection
            Me.GroupHeader1.Visible = False
        End If
        '
        objSubReportDettaglio = New OrarioMensile_Dettaglio
        ' A new detail subreport is built for every group and receives this group's table, text
        ' boxes and totals.
        With objSubReportDettaglio
            .ConfigurazioniSoftware = ConfigurazioniSoftware
            If IsStampaCommessa Then
                ' Label 322 in job-order mode and 301 otherwise, shown beside the bound
                ' description text.
                .lblDipendente.Text = ConfigurazioniSoftware.DescrizioniInLingua(322)
            Else
                .lblDipendente.Text = ConfigurazioniSoftware.DescrizioniInLingua(301)
            End If
            .txtDipendente.Text = txtDipendenteCommessaDescrizione.Text
            .OrariTxtCollection = OrariTextBoxCollection
            .OrariTotaliCollection = OrariTotaliCollection
            .DataSource = myTable
            .PrintWidth = PageStdWidth
        End With
        SubReportDettaglio.Report = objSubReportDettaglio
        SubReportDettaglio.Width = SubReportDettaglio.Report.PrintWidth 'Indispensabile!
        ' The main report takes the subreport's width, which was set to PageStdWidth.
        Me.PrintWidth = SubReportDettaglio.Width
    End Sub
End Class
