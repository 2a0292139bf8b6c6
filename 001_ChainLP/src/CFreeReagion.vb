''' <summary>
''' Holds plain data for a rectangular region: its Rect, a visibility flag and two CComicLine point
''' lists; CComicLine keeps an ArrayList of points, angle and flag fields, and PrevLine/NextLine
''' references that link lines across neighbouring panels.
''' </summary>
Public Class CFreeReagion
    Public Rect As Rectangle
    Public IsVisible As Boolean = True
    Public PointsA As New CComicLine
    Public PointsB As New CComicLine

    Public Sub New(ByVal Rect As Rectangle)
        Me.Rect = Rect
    End Sub

    Public Sub New(ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer)
        Me.Rect = New Rectangle(x, y, w, h)
    End Sub
End Class

Public Class CComicLine
    Public Points As New ArrayList
    Public NonLinearity As Double = 1
    Public Angle As Double = 0
    Public bAngle As Boolean = False
    Public IsVisible As Boolean = True '高速化に際して追加（印字された目印はちょっと不正確）
    Public IsCalc As Boolean = False '算出対象
    Public IsLost As Boolean = False '紛失点フラグ
    Public PrevLine As CComicLine '前のコマとつながっている場合の連結先
    Public NextLine As CComicLine '次のコマとつながっている場合の連結先

End Class
