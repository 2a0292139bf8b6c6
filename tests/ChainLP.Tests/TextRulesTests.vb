''' <summary>
''' 文字列の規則 (自然順ソート、括弧の除去、ローマ字)
''' </summary>
Public Class TextRulesTests
    <Fact>
    Public Sub NaturalSortPutsP2BeforeP10()
        Dim names() As String = {"p10.jpg", "p2.jpg", "p1.jpg"}
        ' keta starts with one entry and is widened with ReDim Preserve whenever a name yields
        ' more values. Each position keeps the largest value seen across all names.
        Dim keta() As Integer = {0}
        For Each n As String In names
            Dim k() As Integer = GetNumKeta(n)
            If keta.Length < k.Length Then ReDim Preserve keta(k.Length - 1)
            For i As Integer = 0 To k.Length - 1
                keta(i) = Math.Max(keta(i), k(i))
            Next
        Next
        ' Keys from GetSortedNumString, built with the shared keta, are compared ordinally, and
        ' the result must be p1, p2, p10.
        Dim sorted = names.OrderBy(Function(n) GetSortedNumString(n, keta), StringComparer.Ordinal).ToArray
        Assert.Equal({"p1.jpg", "p2.jpg", "p10.jpg"}, sorted)
    End Sub

    <Fact>
    Public Sub TrimKakkoDropsBracketsAndKeepsVolumeOnlyWhenAsked()
        ' A full-width parenthesised volume becomes " 上" when kept and disappears otherwise; a
        ' leading bracket block is removed either way.
        Assert.Equal("坊っちゃん 上", CTextConv.TrimKakko("坊っちゃん（上）", True))
        Assert.Equal("坊っちゃん", CTextConv.TrimKakko("坊っちゃん（上）", False))
        Assert.Equal("こころ", CTextConv.TrimKakko("[夏目漱石] こころ", True))
    End Sub

    <Fact>
    Public Sub GetKakkoValueReadsAuthorBetweenMarks()
        Assert.Equal("夏目漱石", CTextConv.GetKakkoValue("[夏目漱石] こころ", "[", "]"))
        ' Without the marks, the result is an empty string.
        Assert.Equal("", CTextConv.GetKakkoValue("こころ", "[", "]"))
    End Sub

    <Fact>
    Public Sub Kata2RomaHandlesYouonAndSokuon()
        Assert.Equal("kyouto", CTextConv.Kata2Roma("キョウト"))
        Assert.Equal("matcha", CTextConv.Kata2Roma("マッチャ"))
        ' Hiragana input is also romanised, and the small tsu doubles the next consonant.
        Assert.Equal("gakkou", CTextConv.Kata2Roma("がっこう"))
    End Sub

    <Fact>
    Public Sub SplitEXKeepsQuotedSeparators()
        ' The separator inside quotes stays in the field, and the quotes are removed.
        Assert.Equal({"Title", "a,b"}, SplitEX("Title,""a,b""", ","c))
    End Sub

    <Fact>
    Public Sub AccentTableSkipsLinesWithoutAKey()
        Dim f As String = Path.Combine(MakeFolder({}), "accent.txt")
        ' The first line has two tab fields and the second has three; loading still succeeds, and
        ' the second line's mapping is applied.
        File.WriteAllLines(f, {"x" & vbTab & "à", "1" & vbTab & "à" & vbTab & "a`"})
        Dim t As New CAccent
        Assert.True(t.LoadINI(f))
        Assert.Equal("à", t.ChangeText("〔a`〕"))
    End Sub
End Class
