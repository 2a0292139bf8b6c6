Imports System.IO
Imports System.Text.RegularExpressions

''' <summary>
''' 共通の変数と関数
''' </summary>
Public Module g
    ''' <summary>英語表示</summary>
    Public EN As Boolean = False
    ''' <summary>バッチモード</summary>
    Public bBatch As Boolean = False
    ''' <summary>コマンドラインの入力ファイル</summary>
    Public BatchInputFile As String = ""
    ''' <summary>マルチコア処理</summary>
    Public bIsMultiCore As Boolean = True
    ''' <summary>
    ''' The GUI worker count defaults to the number of logical processors, while the batch worker
    ''' count defaults to 1.
    ''' </summary>
    Public iMultiGuiCount As Integer = Environment.ProcessorCount
    Public iMultiBatchCount As Integer = 1
    Public WIC As Boolean = False
    ''' <summary>SHMessageBoxCheckを使う</summary>
    Public bXPstyle As Boolean = True
    ''' <summary>パス名から解析の優先順位を推定する</summary>
    Public bEnabledAutoPrio As Boolean = True

    Public Function YenMark(ByVal path As String) As String
        ' "C:\a" becomes "C:\a\", and a path that already ends in a backslash is returned
        ' unchanged.
        If path.EndsWith("\") Then Return path
        Return path & "\"
    End Function

    Public Function GetAppPath() As String
        Return System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
    End Function

    Public Function GetFontsPath() As String
        Return Environment.GetFolderPath(Environment.SpecialFolder.Fonts)
    End Function

    Public Function GetFileSize(ByVal path As String) As UInt32
        ' CUInt throws an OverflowException for files of 4 GiB or more.
        Return CUInt(New FileInfo(path).Length)
    End Function

    ''' <summary>
    ''' 範囲内に丸めて設定
    ''' </summary>
    Public Sub SetNumericValue(ByRef ctl As NumericUpDown, ByVal value As Decimal)
        ' The value is raised to Minimum and then lowered to Maximum, e.g. with a range of 0 to
        ' 100, -5 becomes 0 and 120 becomes 100.
        ctl.Value = Math.Min(Math.Max(value, ctl.Minimum), ctl.Maximum)
    End Sub

    ''' <summary>
    ''' ダブルクォートを考慮した分割 (クォートは除去)
    ''' </summary>
    Public Function SplitEX(ByVal line As String, ByVal sep As Char) As String()
        Dim ret As New List(Of String)
        Dim cur As New System.Text.StringBuilder
        Dim bQuote As Boolean = False
        ' Each quote toggles quoted mode and is dropped, and separators inside quotes are kept, so
        ' a,"b,c",d gives a | b,c | d. A trailing separator yields a final empty item, and an
        ' empty line yields one empty item.
        For Each c As Char In line
            If c = """"c Then
                bQuote = Not bQuote
            ElseIf c = sep And Not bQuote Then
                ret.Add(cur.ToString) : cur.Length = 0
            Else
                cur.Append(c)
            End If
        Next
        ret.Add(cur.ToString)
        Return ret.ToArray
    End Function

    Public Function StrConvEX(ByVal s As String, ByVal mode As VbStrConv) As String
        ' &H411 is the Japanese locale ID, so the conversion follows Japanese rules whatever the
        ' current culture is.
        Return StrConv(s, mode, &H411)
    End Function

    ''' <summary>
    ''' 名前に含まれる数字列ごとの桁数
    ''' </summary>
    Public Function GetNumKeta(ByVal name As String) As Integer()
        ' For example, "vol12_p003" gives {2, 3}.
        Return (From m As Match In Regex.Matches(name, "[0-9]+") Select m.Length).ToArray
    End Function

    ''' <summary>
    ''' 数字列を桁数に合わせて0埋め (自然順ソート用)
    ''' </summary>
    Public Function GetSortedNumString(ByVal name As String, ByVal keta() As Integer) As String
        ' i starts at -1 and is incremented before use, so the first digit run uses keta(0). keta
        ' needs at least one entry per digit run, or indexing fails. PadLeft never shortens a run,
        ' so "p3" with {3} becomes "p003" and then sorts before "p010".
        Dim i As Integer = -1
        Return Regex.Replace(name, "[0-9]+", Function(m As Match)
                                                   i += 1
                                                   Return m.Value.PadLeft(keta(i), "0"c)
                                               End Function)
    End Function

    ''' <summary>
    ''' 頭文字("X:")を消す
    ''' </summary>
    Public Function EraseInitial(ByVal s As String) As String
        ' "C:foo" becomes "foo". Strings shorter than two characters, or with no colon in the
        ' second position, are returned unchanged.
        If s.Length >= 2 AndAlso s(1) = ":"c Then Return s.Substring(2)
        Return s
    End Function
End Module
