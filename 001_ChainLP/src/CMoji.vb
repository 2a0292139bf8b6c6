' Declares the enums for alignment, character class and line style, and CMoji, which holds one
' source character with its cursor, size, style flags, gaiji data and ruby range. The constructor
' sets only the text, position and full-width flag, and makes vertical writing the default.
Partial Public Class CAozora
	''' <summary>
	''' 文字寄せ位置
	''' </summary>
	Public Enum eAlign
		None = 0
		Top = 1
		Center = 2
		Bottom = 3
		RT = 4
		Right = 5
	End Enum

	''' <summary>
	''' 文字列の型
	''' </summary>
	Public Enum eCharMode
		''' <summary>空白</summary>
		Space
		''' <summary>数字</summary>
		Numeric
		''' <summary>英文字</summary>
		English
		''' <summary>ひらがな、カタカナ</summary>
		Kana
		''' <summary>漢字</summary>
		Kanji
		''' <summary>特殊文字など</summary>
		Etc
	End Enum

	''' <summary>
	''' 線の種類
	''' </summary>
	Public Enum eLineMode
		None = 0
		Line = 1
		DoubleLine = 2
		Dot = 3
		Dash = 4
		DashDot = 5
		DashDotDot = 6
		Cancel = 7
		Under = 8
		Wave = 9
		''' <summary>
		''' MAX shares the value 9 with Wave, so any range that runs up to MAX includes Wave.
		''' </summary>
		MAX = 9
	End Enum

	''' <summary>
	''' 元となる1文字のデータ
	''' </summary>
	Public Class CMoji
        Implements ICloneable
		''' <summary>一文字データ</summary>
		Public s As String
		''' <summary>書き込み先カーソル位置</summary>
		Public cur As Point
		''' <summary>文字サイズ</summary>
		Public TextSize As Integer
		''' <summary>書き込みしない文字</summary>
		Public bNull As Boolean
		''' <summary>全角データ</summary>
		Public bZen As Boolean
		''' <summary>縦書きデータ</summary>
		Public bTate As Boolean
		''' <summary>傍点データ</summary>
		Public bRole As Boolean
		''' <summary>外字データパス</summary>
		Public Gaiji As String
		''' <summary>ダッシュ開始点－終了点</summary>
		Public Dot As String
		''' <summary>下線等設定</summary>
		Public LineMode As eLineMode

		Public Bold As Boolean
		Public Gothic As Boolean
		Public Italic As Boolean
		Public Box As Boolean
		Public bKogaki As Boolean
		Public bKaeri As Boolean
		Public bNaga As Boolean
		Public bNinoji As Boolean
		Public bHiragana As Boolean
		Public bUta As Boolean

		Public bHankaku As Boolean
		Public bNaizou As Boolean
		Public bUeShita As Boolean

		Public bPicGaiji As Boolean
		Public PicGaiji As String
        Public PicGaijiLen As Long

		Public Align As eAlign

		Public LineEnd As Integer
		Public RubiStart As Integer
		Public RubiEnd As Integer

        Public Sub New(ByVal s As String, ByVal cur As Point, ByVal bZen As Boolean)
            Me.s = s
            Me.cur = cur
            Me.bZen = bZen
            ' All other fields keep their defaults, except that new characters are vertical and -1
            ' in RubiStart and RubiEnd marks that there is no ruby range.
            bTate = True
            RubiStart = -1
            RubiEnd = -1
        End Sub

        Public Function Clone() As Object Implements ICloneable.Clone
            ' MemberwiseClone copies the fields shallowly; since the fields are value types or
            ' immutable strings, a clone can be edited without changing the original.
            Return Me.MemberwiseClone
        End Function
	End Class
End Class
