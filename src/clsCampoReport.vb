''' <summary>
''' Holds the settings for one field passed to rptStandard through CampiReport; only defaults are
''' set here, and how each property is used depends on the report.
''' </summary>
Public Class clsCampoReport
    Private _DataField As String = String.Empty
    Public Property DataField() As String
        Get
            Return _DataField
        End Get
        Set(ByVal value As String)
            _DataField = value
        End Set
    End Property

    Private _LabelIndex As Integer = 0
    Public Property LabelIndex() As Integer
        Get
            Return _LabelIndex
        End Get
        Set(ByVal value As Integer)
            _LabelIndex = value
        End Set
    End Property

    ''' <summary>
    ''' New fields are Standard unless the caller chooses another TipoCampoReport value.
    ''' </summary>
    Private _Tipo As TipoCampoReport = TipoCampoReport.Standard
    Public Property Tipo() As TipoCampoReport
        Get
            Return _Tipo
        End Get
        Set(ByVal value As TipoCampoReport)
            _Tipo = value
        End Set
    End Property

    ''' <summary>
    ''' False by default, so a field is kept even without a value unless the caller asks otherwise.
    ''' </summary>
    Private _SuppressIfNoValue As Boolean = False
    Public Property SuppressIfNoValue() As Boolean
        Get
            Return _SuppressIfNoValue
        End Get
        Set(ByVal value As Boolean)
            _SuppressIfNoValue = value
        End Set
    End Property

End Class
