''' <summary>
''' Small value holders. CLoHi is an inclusive integer range. CLevel is a black, gray and white
''' triple that can be copied with Clone. CLTRB holds four Single side values. Its Left, Top, Right
''' and Bottom properties clamp negatives to zero on both read and write, while the public m fields
''' keep whatever was assigned to them directly.
''' </summary>
Public Class CLoHi
    Public Lo As Integer
    Public Hi As Integer
    Public Sub New(ByVal rLo As Integer, ByVal rHi As Integer)
        Lo = rLo
        Hi = rHi
    End Sub
    ''' <summary>
    ''' Both ends count, so Lo=3 and Hi=7 gives a length of 5. Setting the length keeps Lo and moves
    ''' Hi, and values below 1 become 1, so Hi ends at or above Lo.
    ''' </summary>
    Public Property Length() As Integer
        Get
            Return Hi - Lo + 1
        End Get
        Set(ByVal value As Integer)
            If value < 1 Then value = 1
            Hi = Lo + value - 1
        End Set
    End Property

    Public ReadOnly Property Center() As Integer
        Get
            ' Integer division truncates, so Lo=3 and Hi=8 gives 5.
            Return (Hi + Lo) \ 2
        End Get
    End Property

End Class

Public Class CLevel
    Public Black As Integer
    Public Gray As Integer
    Public White As Integer
    Public Sub New(ByVal b As Integer, ByVal g As Integer, ByVal w As Integer)
        Black = b
        Gray = g
        White = w
    End Sub
    Public Function Clone() As CLevel
        Return New CLevel(Black, Gray, White)
    End Function
End Class

Public Class CLTRB
    Public mLeft As Single = 0
    Public mTop As Single = 0
    Public mRight As Single = 0
    Public mBottom As Single = 0
    Public Sub New()
    End Sub
    Public Sub New(ByVal l As Single, ByVal t As Single, ByVal r As Single, ByVal b As Single)
        mLeft = l
        mTop = t
        mRight = r
        mBottom = b
    End Sub
    ''' <summary>
    ''' Reads through the clamping properties, so negative source fields arrive as 0. Passing
    ''' Nothing leaves all four sides at 0.
    ''' </summary>
    Public Sub New(ByRef c As CLTRB)
        If c Is Nothing Then Exit Sub
        mLeft = c.Left
        mTop = c.Top
        mRight = c.Right
        mBottom = c.Bottom
    End Sub
    ''' <summary>
    ''' A per of 0 gives s and a per of 1 gives e. For example, s.Left=10, e.Left=20 and per=0.25
    ''' gives 12.5.
    ''' </summary>
    Public Sub New(ByRef s As CLTRB, ByRef e As CLTRB, ByVal per As Single)
        mLeft = (e.Left - s.Left) * per + s.Left
        mTop = (e.Top - s.Top) * per + s.Top
        mRight = (e.Right - s.Right) * per + s.Right
        mBottom = (e.Bottom - s.Bottom) * per + s.Bottom
    End Sub

    Public ReadOnly Property IsEmpty() As Boolean
        Get
            ' True when every raw field is zero or negative, which the clamped getters would all
            ' report as 0.
            Return mLeft <= 0.0 And mTop <= 0.0 And mRight <= 0.0 And mBottom <= 0.0
        End Get
    End Property

    Public Property Left() As Single
        Get
            Return CSng(Math.Max(0.0, mLeft))
        End Get
        Set(ByVal value As Single)
            mLeft = CSng(Math.Max(0.0, value))
        End Set
    End Property

    Public Property Top() As Single
        Get
            Return CSng(Math.Max(0.0, mTop))
        End Get
        Set(ByVal value As Single)
            mTop = CSng(Math.Max(0.0, value))
        End Set
    End Property

    Public Property Right() As Single
        Get
            Return CSng(Math.Max(0.0, mRight))
        End Get
        Set(ByVal value As Single)
            mRight = CSng(Math.Max(0.0, value))
        End Set
    End Property

    Public Property Bottom() As Single
        Get
            Return CSng(Math.Max(0.0, mBottom))
        End Get
        Set(ByVal value As Single)
            mBottom = CSng(Math.Max(0.0, value))
        End Set
    End Property

End Class
