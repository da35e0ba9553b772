''' <summary>
''' Minimal font holder for the receipt layout code: it keeps only a point size and a strikeout
''' flag, set when the constructor's style equals FontStyle.Strikeout exactly; the name argument is
''' not stored.
''' </summary>
Public Class Font
    Dim _size As Integer = 8
    Dim _Strikeout As Boolean = False
    Public Property Size() As Integer
        Get
            Return _size
        End Get
        Set(ByVal value As Integer)
            _size = value
        End Set
    End Property
    Public Property Strikeout() As Boolean
        Get
            Return _Strikeout
        End Get
        Set(ByVal value As Boolean)
            _Strikeout = value
        End Set
    End Property
    Public Sub New(ByVal initFontName As String, ByVal initFontSize As Long, ByVal initFontStyle As Integer)
        _size = initFontSize
        If initFontStyle = FontStyle.Strikeout Then
            _Strikeout = True
        End If
    End Sub


End Class
