''' <summary>
''' Holds one page region's rectangle and its kind (none, text, picture or Nombre), plus lists and
''' flags that start empty or False.
''' </summary>
Public Class CGroup
    Public Rect As Rectangle
    ''' <summary>
    ''' Assigning Nothing to an enum gives its zero value, so the one-argument constructor leaves a
    ''' group as None.
    ''' </summary>
    Public GroupStatus As CGroup.eGroupStatus = Nothing

    Public PreTategaki As New ArrayList

    Public PreYokogaki As New ArrayList
    Public bYokogaki As Boolean = False

    Public LostRubi As New ArrayList

    Public IsDangumi As Boolean = False

    'グループをまとめた実体
    Public IsWorkBit As Boolean

    Public Enum eGroupStatus
        None
        Text
        Picture
        Nombre
    End Enum

    Public Sub New(ByVal rRect As Rectangle)
        Me.Rect = rRect
    End Sub

    Public Sub New(ByVal rRect As Rectangle, ByVal GroupStatus As CGroup.eGroupStatus)
        Me.Rect = rRect
        Me.GroupStatus = GroupStatus
    End Sub

End Class
