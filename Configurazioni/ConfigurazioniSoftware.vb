Imports System.Globalization

Namespace Configurazioni

    ''' <summary>Base form of the program's forms.</summary>
    Public Class MyForm
        Inherits Form
    End Class

    ''' <summary>Settings of the program: the folder of its data file (Dati.xml), its texts and constants.</summary>
    Public Class ConfigurazioniSoftware
        Private Shared ReadOnly Lingua As New CultureInfo("it-IT")
        Private _Dati As DataSet
        Private _imlStandard As ImageList

        ''' <summary>Folder of Dati.xml, PDF.png and Immagini; the program's own folder unless set.</summary>
        Public Property MainDirectory As String = AppDomain.CurrentDomain.BaseDirectory
        Public ReadOnly Property Constants As New Costanti

        Friend ReadOnly Property Dati As DataSet
            Get
                If _Dati Is Nothing Then
                    _Dati = New DataSet
                    _Dati.ReadXml(IO.Path.Combine(MainDirectory, "Dati.xml"), XmlReadMode.ReadSchema)
                End If
                Return _Dati
            End Get
        End Property

        ''' <summary>The company of the data file.</summary>
        Public ReadOnly Property CurrentUser As Utente
            Get
                Dim azienda = Dati.Tables("Azienda").Rows(0)
                Return New Utente With {.RagioneSociale = azienda("RagioneSociale").ToString, .PartitaIva = azienda("PartitaIva").ToString}
            End Get
        End Property

        ''' <summary>Images of the program's buttons, by key ("PDF").</summary>
        Public ReadOnly Property imlStandard As ImageList
            Get
                If _imlStandard Is Nothing Then
                    _imlStandard = New ImageList
                    _imlStandard.Images.Add("PDF", Image.FromFile(IO.Path.Combine(MainDirectory, "PDF.png")))
                End If
                Return _imlStandard
            End Get
        End Property

        ''' <summary>Text number Id of the data file; an empty string for an Id it lacks.</summary>
        Public Function DescrizioniInLingua(ByVal Id As Integer) As String
            For Each riga As DataRow In Dati.Tables("Testi").Rows
                If CInt(riga("Id")) = Id Then Return riga("Testo").ToString
            Next
            Return String.Empty
        End Function

        Public Function FindMonthName(ByVal Mese As Integer) As String
            Return Lingua.DateTimeFormat.GetMonthName(Mese)
        End Function

        Public Function GetDayName(ByVal Giorno As Date) As String
            Return Lingua.DateTimeFormat.GetDayName(Giorno.DayOfWeek)
        End Function

        ''' <summary>Gives the control and all its children the standard font, except the control named Escludi.</summary>
        Public Sub DefinizioneObjStd(ByVal Oggetto As Control, ByVal Escludi As String)
            If Escludi = "" OrElse Oggetto.Name <> Escludi Then Oggetto.Font = New Font("Arial", 9)
            For Each Figlio As Control In Oggetto.Controls
                DefinizioneObjStd(Figlio, Escludi)
            Next
        End Sub
    End Class

    Public Class Utente
        Public Property RagioneSociale As String
        Public Property PartitaIva As String
    End Class

    Public Class Costanti
        Public ReadOnly Property Application As New CostantiApplicazione
        Public ReadOnly Property Screen As New CostantiSchermo
        Public ReadOnly Property Messages As New CostantiMessaggi
    End Class

    Public Class CostantiApplicazione
        Public ReadOnly Property NomeSoftware As String = "Rilevazione ore"
        Public ReadOnly Property Versione As String = "1.0"
    End Class

    ''' <summary>The screen against the 1024 x 768 that the forms were drawn on.</summary>
    Public Class CostantiSchermo
        Public ReadOnly Property Width_FattoreMoltiplicativo As Double = Global.System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width / 1024
        Public ReadOnly Property Height_FattoreMoltiplicativo As Double = Global.System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height / 768
    End Class

    ''' <summary>Ids of the texts of the program's messages.</summary>
    Public Class CostantiMessaggi
        Public ReadOnly Property Attenzione As Integer = 2
    End Class

End Namespace

Namespace FunzioniComuni

    Public Class GestioneFiles
        Public ReadOnly Property File As New GestioneFile
    End Class

    Public Class GestioneFile
        Public Function TestaEsistenza(ByVal FileName As String) As Boolean
            Return IO.File.Exists(FileName)
        End Function
    End Class

End Namespace
