' BatchLP.exe の代わり (本物は入手できない)。
' BatchLP.exe 入力 出力 書名 書名読み 著者 著者読み プロファイル text|graphics
' 同じフォルダの ChainLP.exe のバッチ起動に引数を渡し、終了を待ってその終了コードを返す。
Imports System.IO

Module BatchLP
    Function Main(args As String()) As Integer
        If args.Length <> 8 Then
            Dim usage As String = "BatchLP.exe ""input"" ""output"" ""title"" ""title reading"" ""author"" ""author reading"" ""profile|default"" ""text|graphics"""
            Console.WriteLine(usage)
            System.Windows.Forms.MessageBox.Show(usage, "BatchLP")
            Return 1
        End If
        Dim p As New Process()
        p.StartInfo.FileName = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ChainLP.exe")
        p.StartInfo.Arguments = String.Join(" ", Array.ConvertAll(args, Function(a) """" & a.Replace("""", "") & """"))
        p.StartInfo.UseShellExecute = False
        p.Start()
        p.WaitForExit()
        Return p.ExitCode
    End Function
End Module
