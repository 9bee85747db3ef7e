Public Class ImageClass
    Private dimWidth As Integer
    Private dimHeight As Integer
    Private _Image As Image = Nothing

    Public ReadOnly Property Width() As Integer
        Get
            Return dimWidth
        End Get
    End Property

    Public ReadOnly Property Height() As Integer
        Get
            Return dimHeight
        End Get
    End Property

    Public ReadOnly Property Image As Image
        Get
            Return _Image
        End Get
    End Property

    ''' <summary>
    ''' Loads the image only when the file exists; otherwise Image stays Nothing and Width and
    ''' Height stay 0. Image.FromFile keeps the file open while the image is alive.
    ''' </summary>
    Public Sub New(ByVal FileName As String)
        Dim gf As New FunzioniComuni.GestioneFiles
        If gf.File.TestaEsistenza(FileName) Then
            _Image = Drawing.Image.FromFile(FileName)
            dimWidth = _Image.Width
            dimHeight = _Image.Height
        End If
    End Sub

End Class
