Imports System.Text.RegularExpressions

''' <summary>
''' 文字列変換
''' </summary>
Public Class CTextConv
    ''' <summary>
    ''' KakkoS and KakkoE are used only as character sets in TrimKakko, not as matched pairs. Any
    ''' opener therefore closes with any closer, so "(1]" is also removed.
    ''' </summary>
    Private Const KakkoS As String = "(（[［【〔｛{〈《"
    Private Const KakkoE As String = ")）]］】〕｝}〉》"

    ''' <summary>
    ''' 括弧とその中身を除去する。bVolumeのときは(1)や(上)などの巻数は括弧だけ除く
    ''' </summary>
    Public Shared Function TrimKakko(ByVal s As String, ByVal bVolume As Boolean) As String
        ' Each bracket character is escaped so it stays literal inside the character classes. The
        ' inner class excludes every bracket, so only innermost pairs match, and the single
        ' Replace pass turns "(a(b)c)" into "(a c)".
        Dim pat As String = "[" & EscapeChars(KakkoS) & "]([^" & EscapeChars(KakkoS & KakkoE) & "]*)[" & EscapeChars(KakkoE) & "]"
        Dim ret As String = Regex.Replace(s, pat, Function(m As Match)
                                                      ' Contents made only of digits (half- or
                                                      ' full-width), kanji numerals or the listed volume
                                                      ' characters are kept between spaces. For example,
                                                      ' "本(上)" becomes "本 上 " and finally "本 上".
                                                      If bVolume AndAlso Regex.IsMatch(m.Groups(1).Value, "^[0-9０-９一二三四五六七八九十上中下前後編巻第]+$") Then
                                                          Return " " & m.Groups(1).Value & " "
                                                      End If
                                                      ' Any other bracketed text becomes a single space,
                                                      ' so "A(note)B" gives "A B".
                                                      Return " "
                                                  End Function)
        ' Replacements can leave double or edge spaces, which TrimDoubleSpace collapses.
        Return TrimDoubleSpace(ret)
    End Function

    Private Shared Function EscapeChars(ByVal s As String) As String
        ' Every character gets a backslash, whether or not it is special in a regex.
        Return String.Concat(s.Select(Function(c) "\" & c))
    End Function

    ''' <summary>
    ''' 開始記号と終了記号の間の文字列 (終了記号が空なら末尾まで)
    ''' </summary>
    Public Shared Function GetKakkoValue(ByVal s As String, ByVal sMark As String, ByVal eMark As String) As String
        ' Only the first occurrence of sMark counts. The empty-mark test is needed because
        ' IndexOf("") returns 0 and would otherwise match at the start.
        Dim st As Integer = s.IndexOf(sMark)
        If sMark = "" Or st < 0 Then Return ""
        st += sMark.Length
        ' The search for eMark starts after sMark, so an eMark appearing earlier is ignored. For
        ' example, s = "a]b[c]d" with marks "[" and "]" returns "c".
        Dim ed As Integer = If(eMark = "", -1, s.IndexOf(eMark, st))
        If ed < 0 Then ed = s.Length
        Return s.Substring(st, ed - st).Trim
    End Function

    ''' <summary>
    ''' 連続した空白を1つにして前後を詰める
    ''' </summary>
    Public Shared Function TrimDoubleSpace(ByVal s As String) As String
        ' Runs of two or more mixed half-width and ideographic spaces become one half-width space.
        ' A single ideographic space between words is left unchanged, and both kinds are trimmed
        ' from the ends.
        Return Regex.Replace(s, "[ 　]{2,}", " ").Trim(" "c, "　"c)
    End Function

    ''' <summary>
    ''' カタカナをローマ字(ヘボン式)に
    ''' </summary>
    Public Shared Function Kata2Roma(ByVal s As String) As String
        ' The lookup tables below are keyed by full-width katakana only. Any character that does
        ' not match after this conversion is copied through unchanged by the loop.
        Dim src As String = g.StrConvEX(g.StrConvEX(s, VbStrConv.Wide), VbStrConv.Katakana)
        Dim ret As New System.Text.StringBuilder
        Dim i As Integer = 0
        Do While i < src.Length
            Dim n As Integer = 0
            ' KanaRoma tries a two-character combination first and sets n to the number of
            ' characters consumed, 1 or 2.
            Dim r As String = KanaRoma(src, i, n)
            ' A small tsu doubles the next consonant: "ッカ" gives "kka", and before "ch" it gives
            ' "t", as in "ッチ" giving "tchi". Before a vowel, "n", an unmapped character or the end
            ' of the string it adds nothing.
            If src(i) = "ッ"c Then
                Dim nx As String = KanaRoma(src, i + 1, 0)
                If nx <> "" AndAlso "aiueon".IndexOf(nx(0)) < 0 Then ret.Append(If(nx.StartsWith("ch"), "t", nx.Substring(0, 1)))
                n = 1
            ElseIf src(i) = "ー"c Then
                ' The long-vowel mark is dropped, so "コーヒー" becomes "kohi".
                n = 1
            ElseIf r = "" Then
                ' Characters without a romaji entry, such as kanji, Latin letters or punctuation,
                ' are copied one at a time.
                ret.Append(src(i)) : n = 1
            Else
                ret.Append(r)
            End If
            ' i advances by 2 when a digraph such as "シャ" was consumed, so its small kana is not
            ' read again.
            i += n
        Loop
        Return ret.ToString
    End Function

    ''' <summary>
    ''' Each entry is "kana space romaji". The shared constructor splits them into RomaTable.
    ''' </summary>
    Private Shared ReadOnly Roma1 As String() = Split( _
        "ア a,イ i,ウ u,エ e,オ o,カ ka,キ ki,ク ku,ケ ke,コ ko,サ sa,シ shi,ス su,セ se,ソ so,タ ta,チ chi,ツ tsu,テ te,ト to," & _
        "ナ na,ニ ni,ヌ nu,ネ ne,ノ no,ハ ha,ヒ hi,フ fu,ヘ he,ホ ho,マ ma,ミ mi,ム mu,メ me,モ mo,ヤ ya,ユ yu,ヨ yo," & _
        "ラ ra,リ ri,ル ru,レ re,ロ ro,ワ wa,ヰ i,ヱ e,ヲ o,ン n,ガ ga,ギ gi,グ gu,ゲ ge,ゴ go,ザ za,ジ ji,ズ zu,ゼ ze,ゾ zo," & _
        "ダ da,ヂ ji,ヅ zu,デ de,ド do,バ ba,ビ bi,ブ bu,ベ be,ボ bo,パ pa,ピ pi,プ pu,ペ pe,ポ po,ヴ vu," & _
        "ァ a,ィ i,ゥ u,ェ e,ォ o,ャ ya,ュ yu,ョ yo,ヮ wa", ",")
    ''' <summary>
    ''' Roma2 holds two-character combinations. It is filled partly from the fixed list and partly
    ''' by deriving the ya/yu/yo forms.
    ''' </summary>
    Private Shared ReadOnly Roma2 As New Dictionary(Of String, String)
    Private Shared ReadOnly RomaTable As New Dictionary(Of String, String)

    ''' <summary>
    ''' The shared constructor runs once before first use. RomaTable must be filled before the loop
    ''' that derives the ya/yu/yo forms from it.
    ''' </summary>
    Shared Sub New()
        For Each kv As String In Roma1
            RomaTable(kv.Split(" "c)(0)) = kv.Split(" "c)(1)
        Next
        For Each kv As String In Split("シャ sha,シュ shu,ショ sho,チャ cha,チュ chu,チョ cho,ジャ ja,ジュ ju,ジョ jo,ファ fa,フィ fi,フェ fe,フォ fo,ティ ti,ディ di,ウィ wi,ウェ we,ヴァ va,ヴィ vi,ヴェ ve,ヴォ vo,シェ she,ジェ je,チェ che", ",")
            Roma2(kv.Split(" "c)(0)) = kv.Split(" "c)(1)
        Next
        For Each k As String In Split("キ,ニ,ヒ,ミ,リ,ギ,ビ,ピ", ",")
            ' The final vowel is dropped and ya/yu/yo appended. For example, キ "ki" gives "k", so
            ' キャ becomes "kya".
            Dim r As String = RomaTable(k).Substring(0, RomaTable(k).Length - 1)
            Roma2(k & "ャ") = r & "ya" : Roma2(k & "ュ") = r & "yu" : Roma2(k & "ョ") = r & "yo"
        Next
    End Sub

    ''' <summary>
    ''' i may point past the end, as when a small tsu is the last character. In that case no table
    ''' matches and the function returns "" with n = 1.
    ''' </summary>
    Private Shared Function KanaRoma(ByVal s As String, ByVal i As Integer, ByRef n As Integer) As String
        n = 2
        ' The two-character lookup is tried first so that "シャ" becomes "sha" rather than "shiya".
        If i + 1 < s.Length AndAlso Roma2.ContainsKey(s.Substring(i, 2)) Then Return Roma2(s.Substring(i, 2))
        n = 1
        If i < s.Length AndAlso RomaTable.ContainsKey(s(i)) Then Return RomaTable(s(i))
        Return ""
    End Function

    ''' <summary>
    ''' 読みの取得 (IMEの代わりに仮名の読みを返す)
    ''' </summary>
    Public Shared Function Kanji2Yomi(ByVal hWnd As IntPtr, ByVal s As String, ByVal bKatakana As Boolean) As String
        Return g.StrConvEX(s, If(bKatakana, VbStrConv.Katakana, VbStrConv.Hiragana))
    End Function
End Class
