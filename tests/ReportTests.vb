' The reports of ReportConfig_New, run as the example program runs them, and the rules they rest on.
Imports DataDynamics.ActiveReports.Document
Imports DataDynamics.ActiveReports.Viewer

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test builds a report with Nuovo, runs it on its own message loop with Application.Run, and
''' checks the stub Page items of the Document that the form's Viewer shows. Parallel runs are
''' turned off for the collection, so only one message loop and one REPORTS_PRINTER_DIR value exist
''' at a time.
''' </summary>
Public Class ReportTests
    ''' <summary>
    ''' One ConfigurazioniSoftware is shared by every report and test. Its MainDirectory also roots
    ''' the Immagini folder that Nuovo and the ImageClass test read.
    ''' </summary>
    Private Shared ReadOnly Configurazioni As New Configurazioni.ConfigurazioniSoftware

    ''' <summary>
    ''' Mese and Anno are fixed, so the monthly totals asserted below do not depend on today's date.
    ''' Tipo defaults to Video, which the viewer tests need; only the printer test passes Stampante.
    ''' Only the DIPENDENTI and COMMESSE names get a detail table and fields here; any other name
    ''' leaves dtDetails and CampiReport untouched.
    ''' </summary>
    Private Shared Function Nuovo(ByVal Nome As String, Optional ByVal Tipo As ReportConfig_New.valTipoDiStampa = ReportConfig_New.valTipoDiStampa.Video) As ReportConfig_New
        Dim Report As New ReportConfig_New With {.ConfigurazioniSoftware = Configurazioni, .ReportName = Nome, .TipoDiStampa = Tipo,
            .Mese = 12, .Anno = 2026, .PathImages = IO.Path.Combine(Configurazioni.MainDirectory, "Immagini")}
        If Nome = "DIPENDENTI" Then
            ' The row order this Load call gives is the order that CampiReportShapeEachPrintedRow
            ' expects in its sequence of texts.
            Report.dtDetails = New Configurazioni.Dipendenti With {.ConfigurazioniSoftware = Configurazioni}.Load("Cognome, Nome")
            ' There are three fields: an image column, a name column and a phone column with
            ' SuppressIfNoValue. CampiReportShapeEachPrintedRow replaces this list to compare a
            ' suppressed phone field with an unsuppressed one.
            Report.CampiReport.Add(New clsCampoReport With {.DataField = "Foto", .LabelIndex = 14, .Tipo = TipoCampoReport.Immagine})
            Report.CampiReport.Add(New clsCampoReport With {.DataField = "NomeCompleto", .LabelIndex = 301})
            Report.CampiReport.Add(New clsCampoReport With {.DataField = "Telefono", .LabelIndex = 13, .SuppressIfNoValue = True})
        ElseIf Nome = "COMMESSE" Then
            ' With these arguments both open and closed jobs come back, as
            ' CommesseLoadFiltersOpenClosedAndWorkedJobs shows, so the COMMESSE viewer test
            ' expects the closed job too.
            Report.dtDetails = New Configurazioni.Commesse With {.ConfigurazioniSoftware = Configurazioni}.Load("Descrizione", True, True, Date.MinValue, False)
            Report.CampiReport.Add(New clsCampoReport With {.DataField = "Descrizione", .LabelIndex = 15})
            Report.CampiReport.Add(New clsCampoReport With {.DataField = "Cliente", .LabelIndex = 16})
        End If
        Return Report
    End Function

    ''' <summary>Runs the form as the example does; once it is shown, Azione gets its viewer, then the form closes.</summary>
    Private Shared Sub Mostra(ByVal Form As ReportConfig_New, ByVal Azione As Action(Of Viewer))
        ' A throw inside the Tick handler would escape into the Windows Forms message loop rather
        ' than fail the test. So it is caught, the form is closed anyway, and the exception is
        ' rethrown after Application.Run returns, with the original kept as InnerException.
        Dim Errore As Exception = Nothing
        AddHandler Form.Shown, Sub()
                                   ' The 100 ms timer moves Azione to a later pass of the message
                                   ' loop, after Shown has returned.
                                   Dim Attesa As New Timer With {.Interval = 100}
                                   AddHandler Attesa.Tick, Sub()
                                                               ' The timer stops first, so Azione runs once even
                                                               ' when it pumps messages itself, as the PDF test
                                                               ' does while a modal dialog is open.
                                                               Attesa.Stop()
                                                               Try
                                                                   ' The form must hold exactly one Viewer among its
                                                                   ' direct children; otherwise Single throws and
                                                                   ' Errore reports it.
                                                                   Azione(Form.Controls.OfType(Of Viewer).Single)
                                                               Catch ex As Exception
                                                                   Errore = ex
                                                               End Try
                                                               ' Closing the form passed to Application.Run ends
                                                               ' that loop, which lets Mostra return.
                                                               Form.Close()
                                                           End Sub
                                   Attesa.Start()
                               End Sub
        Application.Run(Form)
        If Errore IsNot Nothing Then Throw New Exception(Errore.Message, Errore)
    End Sub

    ''' <summary>
    ''' This yields every descendant of Padre, each control before its own children, depth first; a
    ''' control with no children adds nothing. The PDF test uses it to reach controls nested inside
    ''' the file dialog.
    ''' </summary>
    Private Shared Function Controlli(ByVal Padre As Control) As IEnumerable(Of Control)
        Return Padre.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(Controlli(c)))
    End Function

    ''' <summary>
    ''' Texts come in page order, then item order. Because they are joined with line feeds, callers
    ''' can match adjacent items as "A" &amp; vbLf &amp; "B".
    ''' </summary>
    Private Shared Function Testi(ByVal Pagine As IEnumerable(Of Page)) As String
        Return String.Join(vbLf, Pagine.SelectMany(Function(p) p.Items).Where(Function(i) i.Kind = ItemKind.Text).Select(Function(i) i.Text))
    End Function

    ''' <summary>The Quanti texts before the last "Totale" of Nome's sheet: its totals row.</summary>
    Private Shared Function Totali(ByVal Pagine As IEnumerable(Of Page), ByVal Nome As String, ByVal Quanti As Integer) As String()
        ' The slice runs from the first text equal to Nome up to, but not including, the next
        ' "Dipendente" or "Commessa" header, which is Nome's section. If Nome is absent, Righe is
        ' empty.
        Dim Righe = Testi(Pagine).Split(CChar(vbLf)).SkipWhile(Function(t) t <> Nome).TakeWhile(Function(t) t <> "Dipendente" AndAlso t <> "Commessa").ToArray
        ' Example: if "Totale" is at index 20 and Quanti is 4, Skip(16).Take(4) returns the texts
        ' at indexes 16 to 19.
        Return Righe.Skip(Array.LastIndexOf(Righe, "Totale") - Quanti).Take(Quanti).ToArray
    End Function

    ''' <summary>
    ''' Item "Tool999" is the one the stub Button names "Tool" &amp; Id for Id 999, so this checks
    ''' that the report added the PDF button with that caption.
    ''' </summary>
    <Fact>
    Public Sub DipendentiShowsEveryEmployeeInTheViewerWithThePdfButton()
        Mostra(Nuovo("DIPENDENTI"), Sub(Viewer)
                                        Dim Pagina = Testi(Viewer.Document.Pages)
                                        For Each Atteso In {"Costruzioni Esempio S.r.l.", "Foto", "Dipendente", "Telefono", "Bianchi Anna", "Neri Paolo", "Rossi Mario", "333 1234567", "Verdi Luca"}
                                            Assert.Contains(Atteso, Pagina)
                                        Next
                                        Assert.True(Viewer.Visible)
                                        Assert.Equal("PDF Export", Viewer.Toolbar.Items("Tool999").Text)
                                    End Sub)
    End Sub

    ''' <summary>
    ''' Nuovo loads jobs with both flags True, so both open and closed jobs must show.
    ''' </summary>
    <Fact>
    Public Sub CommesseShowsEveryJobInTheViewer()
        Mostra(Nuovo("COMMESSE"), Sub(Viewer)
                                      Dim Pagina = Testi(Viewer.Document.Pages)
                                      For Each Atteso In {"Descrizione", "Cliente", "Magazzino", "Ponte Nord", "Provincia", "Vecchio cantiere"}
                                          Assert.Contains(Atteso, Pagina)
                                      Next
                                  End Sub)
    End Sub

    <Fact>
    Public Sub OrarioMensileTotalsEachEmployeesMonthCarryingMinutesIntoHours()
        ' Minutes carry into hours: 8 + 8 + 8 + 7:45 + 4 + 4 gives 39 h 45, and 1:30 + 0:45 gives
        ' 2 h 15. Together they make 41 h 60, shown as 42 h. The holiday day is counted in days
        ' and adds nothing to the hour total.
        Mostra(Nuovo("ORARIO MENSILE"), Sub(Viewer)
                                            Dim Pagine = Viewer.Document.Pages
                                            Assert.Contains("Orario mensile dipendenti dicembre 2026", Testi(Pagine))
                                            ' The employee's name text is followed directly by the
                                            ' day column header.
                                            Assert.Contains("Rossi Mario" & vbLf & "Giorno", Testi(Pagine))
                                            ' The text after the day number 2 is its note.
                                            Assert.Contains("2" & vbLf & "Consegna urgente", Testi(Pagine))
                                            ' 8 + 8 + 8 + 7:45 + 4 + 4 ordinary, 1:30 + 0:45 overtime, one day of holiday; Verdi's 4 January lies outside.
                                            Assert.Equal({"39 h 45", "2 h 15", "1 gg", "42 h"}, Totali(Pagine, "Rossi Mario", 4))
                                            ' Here the total is 26 h 45 + 2 h = 28 h 45.
                                            Assert.Equal({"26 h 45", "2 h", "28 h 45"}, Totali(Pagine, "Verdi Luca", 3))
                                            Assert.DoesNotContain("Neri Paolo", Testi(Pagine))
                                            ' The period title ends before the date, and a row after a note row is as tall as one before it.
                                            Dim Voce = Function(Testo As String) Pagine(0).Items.First(Function(i) i.Text = Testo)
                                            ' Voce takes the first text item with exactly that
                                            ' text on the first page, and throws if there is none.
                                            ' The title's right edge, X + Width in inches, must
                                            ' not pass the left edge of the text holding today's
                                            ' date in the current culture's short format.
                                            Assert.InRange(Voce("Orario mensile dipendenti dicembre 2026").X + Voce("Orario mensile dipendenti dicembre 2026").Width, 0, Voce(Now.Date.ToShortDateString).X)
                                            ' Assert.Equal with precision 3 rounds both spacings
                                            ' to three decimals. The spacing from row 5 to row 6,
                                            ' after the note on day 2, must match the spacing from
                                            ' row 1 to row 2.
                                            Assert.Equal(Voce("2").Y - Voce("1").Y, Voce("6").Y - Voce("5").Y, 3)
                                        End Sub)
    End Sub

    <Fact>
    Public Sub OrarioMensileCommessaTotalsEachJobOverTheMonthOnly()
        Mostra(Nuovo("ORARIO MENSILE COMMESSA"), Sub(Viewer)
                                                     Dim Pagine = Viewer.Document.Pages
                                                     Assert.Contains("Orario mensile commesse dicembre 2026", Testi(Pagine))
                                                     ' 30 November and 4 January lie outside the month.
                                                     Assert.Equal({"43 h 45", "2 h 15", "46 h"}, Totali(Pagine, "Ponte Nord", 3))
                                                     Assert.DoesNotContain("Vecchio cantiere", Testi(Pagine))
                                                 End Sub)
    End Sub

    <Fact>
    Public Sub StampantePrintsOneCopyWithoutDialogAndClosesItself()
        ' A fresh folder named by a GUID means the file counts see only this run's prints. The
        ' stub printer reads REPORTS_PRINTER_DIR when Print runs.
        Dim Cartella = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid.ToString)
        Environment.SetEnvironmentVariable("REPORTS_PRINTER_DIR", Cartella)
        Dim Report = Nuovo("ORARIO MENSILE", ReportConfig_New.valTipoDiStampa.Stampante)
        Dim Scaduto As Boolean
        ' If the form never closed itself, Application.Run would block for good. After 20 s this
        ' timer closes the form and sets Scaduto, so the test fails instead of hanging.
        Dim Limite As New Timer With {.Interval = 20000}
        AddHandler Limite.Tick, Sub()
                                    Scaduto = True
                                    Report.Close()
                                End Sub
        Limite.Start()
        Application.Run(Report)
        Limite.Stop()
        Assert.False(Scaduto, "The form did not close itself.")
        ' The stub writes one print_<stamp>_copy<n>_page<m>.png file per page per copy. Three
        ' copy1 files and no copy2 files mean a three-page document printed once.
        Assert.Equal(3, IO.Directory.GetFiles(Cartella, "*_copy1_page*.png").Length)
        Assert.Empty(IO.Directory.GetFiles(Cartella, "*_copy2_*"))
    End Sub

    <Fact>
    Public Sub PdfButtonAsksForAFileWritesThePdfAndShowsMessage162()
        Dim File = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid.ToString & ".pdf")
        Dim Messaggio As String = Nothing
        ' PerformClick does not return while the modal save dialog and then the message box are
        ' open. This timer keeps ticking inside those modal loops, so it drives them from the same
        ' thread.
        Mostra(Nuovo("ORARIO MENSILE"), Sub(Viewer)
                                            Dim Dialoghi As New Timer With {.Interval = 200}
                                            AddHandler Dialoghi.Tick, Sub()
                                                                          For Each Dialogo In Application.OpenForms.OfType(Of Form).ToList
                                                                              If Dialogo.Text = Configurazioni.DescrizioniInLingua(753) Then
                                                                                  ' The first editable combo box found depth first
                                                                                  ' gets the path, and the button whose text contains
                                                                                  ' "Save" confirms it.
                                                                                  Controlli(Dialogo).OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = File
                                                                                  Controlli(Dialogo).OfType(Of Button).First(Function(b) b.Text.Contains("Save")).PerformClick()
                                                                              ElseIf Dialogo.Text = Configurazioni.DescrizioniInLingua(Configurazioni.Constants.Messages.Attenzione) Then
                                                                                  Dialoghi.Stop()
                                                                                  ' The message text is read from the non-public field
                                                                                  ' msgbox_text of the message box form. If that field
                                                                                  ' is missing, GetField returns Nothing, and GetValue
                                                                                  ' throws, which Mostra reports.
                                                                                  Messaggio = CStr(Dialogo.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Dialogo))
                                                                                  Dialogo.Close()
                                                                              End If
                                                                          Next
                                                                      End Sub
                                            Dialoghi.Start()
                                            ' The stub Button's Click calls
                                            ' ViewerToolbar.OnToolClick, which raises
                                            ' Viewer.ToolClick; the report's handler must then
                                            ' open the save dialog.
                                            Viewer.Toolbar.Items("Tool999").PerformClick()
                                        End Sub)
        Assert.Equal(Configurazioni.DescrizioniInLingua(162), Messaggio)
        ' With -layout and "-" as the output file, pdftotext writes the PDF's text to standard
        ' output, and ReadToEnd waits until the program closes it. The pdftotext program must be
        ' on the path.
        Dim Lettore = Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo("pdftotext", "-layout """ & File & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim Pdf = Lettore.StandardOutput.ReadToEnd
        For Each Atteso In {"Costruzioni Esempio S.r.l.", "Rossi Mario", "Consegna urgente", "39 h 45"}
            Assert.Contains(Atteso, Pdf)
        Next
    End Sub

    ''' <summary>
    ''' For an existing file, Image is loaded and Width matches it. For a missing file, no exception
    ''' is thrown: Image stays Nothing and Width stays 0.
    ''' </summary>
    <Fact>
    Public Sub ImageClassLoadsAnExistingFileOnly()
        Dim Cartella = IO.Path.Combine(Configurazioni.MainDirectory, "Immagini")
        Dim Trovata As New ImageClass(IO.Path.Combine(Cartella, "rossi.png"))
        Assert.NotNull(Trovata.Image)
        Assert.Equal(Trovata.Image.Width, Trovata.Width)
        Dim Mancante As New ImageClass(IO.Path.Combine(Cartella, "neri.png"))
        Assert.Null(Mancante.Image)
        Assert.Equal(0, Mancante.Width)
    End Sub

    <Fact>
    Public Sub CampiReportShapeEachPrintedRow()
        Dim Report = Nuovo("DIPENDENTI")
        ' The phone field appears twice, once with SuppressIfNoValue and once without, so both
        ' behaviours show on the same single page.
        Report.CampiReport = New List(Of clsCampoReport) From {
            New clsCampoReport With {.DataField = "Foto", .LabelIndex = 14, .Tipo = TipoCampoReport.Immagine},
            New clsCampoReport With {.DataField = "NomeCompleto", .LabelIndex = 301},
            New clsCampoReport With {.DataField = "Telefono", .LabelIndex = 13, .SuppressIfNoValue = True},
            New clsCampoReport With {.DataField = "Telefono", .LabelIndex = 13}}
        Mostra(Report, Sub(Viewer)
                           Dim Pagina = Viewer.Document.Pages.Single
                           ' One header text appears per field in list order, the duplicate
                           ' included.
                           Assert.Contains("Foto" & vbLf & "Dipendente" & vbLf & "Telefono" & vbLf & "Telefono", Testi({Pagina}))
                           ' Bianchi has no phone: only the field that keeps empty values prints one; Neri's photo file is missing.
                           Assert.Contains("Bianchi Anna" & vbLf & vbLf & "Neri Paolo" & vbLf & "320 1112223" & vbLf & "320 1112223", Testi({Pagina}))
                           ' A missing photo file must add no Image item, which keeps the count at
                           ' three.
                           Assert.Equal(3, Pagina.Items.Where(Function(i) i.Kind = ItemKind.Image).Count)
                           ' An image field never prints its value as text.
                           Assert.DoesNotContain("rossi.png", Testi({Pagina}))
                       End Sub)
    End Sub

    <Fact>
    Public Sub CommesseLoadFiltersOpenClosedAndWorkedJobs()
        Dim Commesse As New Configurazioni.Commesse With {.ConfigurazioniSoftware = Configurazioni}
        ' Descizioni keeps the rows' order, so each assertion also checks the order in which Load
        ' returns jobs.
        Dim Descrizioni = Function(Tabella As DataTable) Tabella.Rows.Cast(Of DataRow).Select(Function(r) r("Descrizione").ToString).ToArray
        Assert.Equal({"Magazzino", "Ponte Nord", "Scuola media"}, Descrizioni(Commesse.Load("Descrizione", True, False, Date.MinValue, False)))
        Assert.Equal({"Vecchio cantiere"}, Descrizioni(Commesse.Load("Descrizione", False, True, #6/30/2025#, False)))
        ' Moving the Date argument one day later than in the call above empties the result.
        Assert.Empty(Descrizioni(Commesse.Load("Descrizione", False, True, #7/1/2025#, False)))
        ' The last argument set to True drops the closed job even though both flags are True.
        Assert.Equal({"Magazzino", "Ponte Nord", "Scuola media"}, Descrizioni(Commesse.Load("Descrizione", True, True, Date.MinValue, True)))
    End Sub
End Class
