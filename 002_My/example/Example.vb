''' <summary>
''' 設定クラスの例: 前回保存した値を表示し、新しい値を設定して保存する (2回目の実行で保存値が表示される)
''' </summary>
Module Example
    Sub Main(ByVal args As String())
        Console.WriteLine("Output=" & My.MySettings.Default.Output & " Width=" & My.MySettings.Default.Width)
        ' The first command-line argument, when present, becomes the saved Output; otherwise the
        ' fixed path is stored.
        My.MySettings.Default.Output = If(args.Length > 0, args(0), "/tmp/books")
        My.MySettings.Default.Width = 758
        My.MySettings.Default.Save()
        Console.WriteLine("saved Output=" & My.MySettings.Default.Output)
    End Sub
End Module
