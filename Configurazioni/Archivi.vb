Namespace Configurazioni

    ''' <summary>Employees of the data file.</summary>
    Public Class Dipendenti
        Public Property ConfigurazioniSoftware As ConfigurazioniSoftware

        ''' <summary>All employees sorted by Ordinamento (e.g. "Cognome, Nome"), with NomeCompleto: Cognome Nome.</summary>
        Public Function Load(ByVal Ordinamento As String) As DataTable
            Dim tabella = New DataView(ConfigurazioniSoftware.Dati.Tables("Dipendenti"), "", Ordinamento, DataViewRowState.CurrentRows).ToTable()
            tabella.Columns.Add("NomeCompleto", GetType(String), "Cognome + ' ' + Nome")
            Return tabella
        End Function
    End Class

    ''' <summary>Jobs of the data file.</summary>
    Public Class Commesse
        Public Property ConfigurazioniSoftware As ConfigurazioniSoftware

        ''' <summary>
        ''' Jobs sorted by Ordinamento. Aperte takes the open jobs, Chiuse the closed ones closed on or after
        ''' ChiuseDal (Date.MinValue: any date); SoloConOre keeps only the jobs that have hour entries.
        ''' </summary>
        Public Function Load(ByVal Ordinamento As String, ByVal Aperte As Boolean, ByVal Chiuse As Boolean, ByVal ChiuseDal As Date, ByVal SoloConOre As Boolean) As DataTable
            Dim tutte = ConfigurazioniSoftware.Dati.Tables("Commesse")
            Dim tabella = tutte.Clone()
            For Each riga As DataRow In tutte.Rows
                Dim presa As Boolean
                If CBool(riga("Chiusa")) Then
                    presa = Chiuse AndAlso (IsDBNull(riga("DataChiusura")) OrElse CDate(riga("DataChiusura")) >= ChiuseDal)
                Else
                    presa = Aperte
                End If
                If SoloConOre Then presa = presa AndAlso ConfigurazioniSoftware.Dati.Tables("Ore").Rows.Cast(Of DataRow)().Any(Function(ora) CInt(ora("Commessa")) = CInt(riga("Codice")))
                If presa Then tabella.ImportRow(riga)
            Next
            Return New DataView(tabella, "", Ordinamento, DataViewRowState.CurrentRows).ToTable()
        End Function
    End Class

    ''' <summary>One hour entry: on day Giorno of its month, Giorni days or Ore hours and Minuti minutes of type CodiceOrario.</summary>
    Public Class OraClass
        Public Property Dipendente As Integer
        Public Property Commessa As Integer
        Public Property Giorno As Integer
        Public Property CodiceOrario As Integer
        Public Property Giorni As Double
        Public Property Ore As Integer
        Public Property Minuti As Integer
        Public Property Note As String = String.Empty
    End Class

    ''' <summary>Hour entries of the data file.</summary>
    Public Class Ore
        Public Property ConfigurazioniSoftware As ConfigurazioniSoftware

        ''' <summary>
        ''' The entries from DataDa to DataA, in date order when OrdinaPerData; Dipendente and Commessa keep
        ''' only that employee's or job's entries, 0 takes any.
        ''' </summary>
        Public Function Load(ByVal DataDa As Date, ByVal DataA As Date, ByVal OrdinaPerData As Boolean, ByVal Dipendente As Integer, ByVal Commessa As Integer) As List(Of OraClass)
            Dim righe = ConfigurazioniSoftware.Dati.Tables("Ore").Rows.Cast(Of DataRow)().Where(
                Function(r) CDate(r("Data")).Date >= DataDa.Date AndAlso CDate(r("Data")).Date <= DataA.Date AndAlso
                            (Dipendente = 0 OrElse CInt(r("Dipendente")) = Dipendente) AndAlso (Commessa = 0 OrElse CInt(r("Commessa")) = Commessa))
            If OrdinaPerData Then righe = righe.OrderBy(Function(r) CDate(r("Data")))
            Return righe.Select(Function(r) New OraClass With {.Dipendente = CInt(r("Dipendente")), .Commessa = CInt(r("Commessa")),
                .Giorno = CDate(r("Data")).Day, .CodiceOrario = CInt(r("CodiceOrario")), .Giorni = CDbl(r("Giorni")), .Ore = CInt(r("Ore")),
                .Minuti = CInt(r("Minuti")), .Note = r("Note").ToString}).ToList()
        End Function
    End Class

    ''' <summary>A timetable type: counted in days when HasGiorniDefinition, else in hours and minutes.</summary>
    Public Class OrarioConfigurazioneClass
        Public Property Codice As Integer
        Public Property Descrizione As String
        Public Property HasGiorniDefinition As Boolean

        Public Overrides Function ToString() As String
            Return Descrizione
        End Function
    End Class

    ''' <summary>Totals of one timetable type.</summary>
    Public Class OrariTotaliClass
        Public Property CodiceOrario As Integer
        Public Property Giorni As Double
        Public Property Ore As Integer
        Public Property Minuti As Integer
    End Class

    ''' <summary>Timetable types of the data file.</summary>
    Public Class OrariConfigurazione
        Public Property ConfigurazioniSoftware As ConfigurazioniSoftware

        ''' <summary>
        ''' The types sorted by Ordinamento ("" keeps the file's order). Attivi and NonAttivi choose active and
        ''' inactive types; SoloGiorni keeps the types counted in days, SoloOre those counted in hours.
        ''' </summary>
        Public Function Load(ByVal Ordinamento As String, ByVal SoloGiorni As Boolean, ByVal Attivi As Boolean, ByVal NonAttivi As Boolean, ByVal SoloOre As Boolean) As List(Of OrarioConfigurazioneClass)
            Dim elenco As New List(Of OrarioConfigurazioneClass)
            For Each riga As DataRowView In New DataView(ConfigurazioniSoftware.Dati.Tables("OrariConfigurazione"), "", Ordinamento, DataViewRowState.CurrentRows)
                Dim giorni = CBool(riga("HasGiorniDefinition"))
                If If(CBool(riga("Attivo")), Attivi, NonAttivi) AndAlso Not (SoloGiorni AndAlso Not giorni) AndAlso Not (SoloOre AndAlso giorni) Then
                    elenco.Add(New OrarioConfigurazioneClass With {.Codice = CInt(riga("Codice")), .Descrizione = riga("Descrizione").ToString, .HasGiorniDefinition = giorni})
                End If
            Next
            Return elenco
        End Function

        ''' <summary>The type with that Codice, active or not; Nothing when there is none.</summary>
        Public Function GetOrarioConfigura_ByID(ByVal Codice As Integer) As OrarioConfigurazioneClass
            Return Load("", False, True, True, False).FirstOrDefault(Function(o) o.Codice = Codice)
        End Function
    End Class

End Namespace
