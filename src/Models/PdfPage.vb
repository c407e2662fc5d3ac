' Records facts about one PDF page: its size in pixels and centimetres, its resolution on each
' axis, word and character counts, the page index, a paper format, and a full text with a date
' string. The class computes nothing and stores every value as assigned. Whoever fills it must
' keep pixels, centimetres and DPI consistent, and keep HasFulltext in step with Fulltext. Numbers
' start at 0, strings at Nothing, the flag at False, and PageFormat at the enum's zero value.
Namespace Models
Public Class PdfPage

    Private _WidthPixel As Integer
    Public Property WidthPixel() As Integer
        Get
            Return _WidthPixel
        End Get
        Set(value As Integer)
            _WidthPixel = value
        End Set
    End Property

    Private _HeightPixel As Integer
    Public Property HeightPixel() As Integer
        Get
            Return _HeightPixel
        End Get
        Set(value As Integer)
            _HeightPixel = value
        End Set
    End Property

    Private _WidthCm As Double
    Public Property WidthCm() As Double
        Get
            Return _WidthCm
        End Get
        Set(value As Double)
            _WidthCm = value
        End Set
    End Property

    Private _HeightCm As Double
    Public Property HeightCm() As Double
        Get
            Return _HeightCm
        End Get
        Set(value As Double)
            _HeightCm = value
        End Set
    End Property

    Private _CountWords As Integer
    Public Property CountWords() As Integer
        Get
            Return _CountWords
        End Get
        Set(value As Integer)
            _CountWords = value
        End Set
    End Property

    Private _CountChars As Integer
    Public Property CountChars() As Integer
        Get
            Return _CountChars
        End Get
        Set(value As Integer)
            _CountChars = value
        End Set
    End Property

    Private _PageIndex As Integer
    Public Property PageIndex() As Integer
        Get
            Return _PageIndex
        End Get
        Set(value As Integer)
            _PageIndex = value
        End Set
    End Property

    ''' <summary>
    ''' This field is not initialised, so a new page reports A0_Hochformat, the enum's zero value,
    ''' and not Undefined. Assign Undefined explicitly when the format is unknown.
    ''' </summary>
    Private _PageFormat As Format
    Public Property PageFormat() As Format
        Get
            Return _PageFormat
        End Get
        Set(value As Format)
            _PageFormat = value
        End Set
    End Property

    Private _Fulltext As String
    Public Property Fulltext() As String
        Get
            Return _Fulltext
        End Get
        Set(value As String)
            _Fulltext = value
        End Set
    End Property

    ''' <summary>
    ''' This is text, not a DateTime, so no date format is enforced or parsed here.
    ''' </summary>
    Private _FulltextDate As String
    Public Property FulltextDate() As String
        Get
            Return _FulltextDate
        End Get
        Set(value As String)
            _FulltextDate = value
        End Set
    End Property

    Private _DpiX As Integer
    Public Property DpiX() As Integer
        Get
            Return _DpiX
        End Get
        Set(value As Integer)
            _DpiX = value
        End Set
    End Property

    Private _DpiY As Integer
    Public Property DpiY() As Integer
        Get
            Return _DpiY
        End Get
        Set(value As Integer)
            _DpiY = value
        End Set
    End Property

    Private _HasFulltext As Boolean
    Public Property HasFulltext() As Boolean
        Get
            Return _HasFulltext
        End Get
        Set(value As Boolean)
            _HasFulltext = value
        End Set
    End Property

    ''' <summary>
    ''' Members take implicit values in declaration order. A0_Hochformat to A6_Hochformat are 0 to
    ''' 6, A0_Querformat to A6_Querformat are 7 to 13, and Undefined is 14. Inserting or reordering
    ''' members shifts these numbers wherever a format is stored or compared as an integer.
    ''' </summary>
    Public Enum Format

        'Hochformat
        A0_Hochformat
        A1_Hochformat
        A2_Hochformat
        A3_Hochformat
        A4_Hochformat
        A5_Hochformat
        A6_Hochformat

        'Querformat
        A0_Querformat
        A1_Querformat
        A2_Querformat
        A3_Querformat
        A4_Querformat
        A5_Querformat
        A6_Querformat

        Undefined

    End Enum

End Class
End Namespace
