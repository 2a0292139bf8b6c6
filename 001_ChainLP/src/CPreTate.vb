''' <summary>
''' Carries one rectangle with lists and angle and role flags; only the constructor sets Rect, each
''' list starts empty, Angle starts at 0 and each flag starts False except IsVisible.
''' </summary>
Public Class CPreTate
    'PreTateにはPreMojiがリスト追加されていく
    '            ↑ｺｲﾂにﾓｼﾞを貼り合わせたり,除去したりして・・・

    Public Rect As Rectangle                'ツッコミ用の枠を維持する

    Public PreMojiList As New ArrayList     'ゴミ箱

    Public TestMojiList As New ArrayList    'チェックした文字を溜める箱
    Public OnceMojiList As New ArrayList    'すでに処理が終わった文字(削除防止リスト)


    ''' <summary>
    ''' A default Angle of 0 looks the same as a measured zero, so check bAngle to tell them apart.
    ''' </summary>
    Public Angle As Double = 0              'ブラック判定で使用する
    Public bAngle As Boolean = False        '角度が確定したかどうかを識別する

    Public IsRubi As Boolean = False        'ルビ.ふりがな

    'タイトルなら30行目まで行ける
    Public IsTitle As Boolean = False        'ブラック判定をしない

    Public IsVisible As Boolean = True     'プレテの表示・非表示

    Public Sub New(ByVal rRect As Rectangle)
        Me.Rect = rRect

    End Sub
End Class
