''' <summary>
''' Example.exe REPORT [Video|Stampante] [MESE ANNO]: REPORT is DIPENDENTI, COMMESSE, "ORARIO MENSILE" or
''' "ORARIO MENSILE COMMESSA"; the two monthly reports take the month and the year.
''' </summary>
Module Program

    Sub Main(ByVal args As String())
        Dim Configurazioni As New Configurazioni.ConfigurazioniSoftware
        ' At least the report name must be passed, since args(0) is read unconditionally.
        Dim Report As New Reports.ReportConfig_New With {.ConfigurazioniSoftware = Configurazioni, .ReportName = args(0),
            .PathImages = IO.Path.Combine(Configurazioni.MainDirectory, "Immagini")}
        ' The second argument is matched against valTipoDiStampa's names ignoring case, so "video"
        ' works too; without it TipoDiStampa keeps its initial value.
        If args.Length > 1 Then Report.TipoDiStampa = CType([Enum].Parse(GetType(Reports.ReportConfig_New.valTipoDiStampa), args(1), True), Reports.ReportConfig_New.valTipoDiStampa)
        Select Case Report.ReportName.ToUpper
            Case "DIPENDENTI"
                ' The employee list is sorted by surname, then by name.
                Report.dtDetails = New Configurazioni.Dipendenti With {.ConfigurazioniSoftware = Configurazioni}.Load("Cognome, Nome")
                ' Foto is printed as a picture, and Telefono is left out of any row where it is
                ' empty.
                Report.CampiReport.Add(New Reports.clsCampoReport With {.DataField = "Foto", .LabelIndex = 14, .Tipo = Reports.TipoCampoReport.Immagine})
                Report.CampiReport.Add(New Reports.clsCampoReport With {.DataField = "Cognome", .LabelIndex = 11})
                Report.CampiReport.Add(New Reports.clsCampoReport With {.DataField = "Nome", .LabelIndex = 12})
                Report.CampiReport.Add(New Reports.clsCampoReport With {.DataField = "Telefono", .LabelIndex = 13, .SuppressIfNoValue = True})
            Case "COMMESSE"
                ' Both open and closed jobs are taken, closed on any date, with or without hours.
                Report.dtDetails = New Configurazioni.Commesse With {.ConfigurazioniSoftware = Configurazioni}.Load("Descrizione", True, True, Date.MinValue, False)
                Report.CampiReport.Add(New Reports.clsCampoReport With {.DataField = "Logo", .LabelIndex = 17, .Tipo = Reports.TipoCampoReport.Immagine})
                Report.CampiReport.Add(New Reports.clsCampoReport With {.DataField = "Codice", .LabelIndex = 10})
                Report.CampiReport.Add(New Reports.clsCampoReport With {.DataField = "Descrizione", .LabelIndex = 15})
                Report.CampiReport.Add(New Reports.clsCampoReport With {.DataField = "Cliente", .LabelIndex = 16, .SuppressIfNoValue = True})
            ' Any other name reads the month and the year from args(2) and args(3), so the print
            ' type must be given before them.
            Case Else
                Report.Mese = CInt(args(2))
                Report.Anno = CInt(args(3))
        End Select
        Application.Run(Report)
    End Sub

End Module
