' BatchLP.exe の代わり (本物は入手できない)。
' BatchLP.exe 入力 出力 書名 書名読み 著者 著者読み プロファイル text|graphics
' 同じフォルダの ChainLP.exe のバッチ起動に引数を渡し、終了を待ってその終了コードを返す。
' ジョブは一つずつ順に流す (ChainLP の作業フォルダ ePubTemp などは共有なので並行できない)。
Imports System.IO

Module BatchLP
    Function Main(args As String()) As Integer
        If args.Length <> 8 Then
            Dim usage As String = "BatchLP.exe ""input"" ""output"" ""title"" ""title reading"" ""author"" ""author reading"" ""profile|default"" ""text|graphics"""
            Console.WriteLine(usage)
            System.Windows.Forms.MessageBox.Show(usage, "BatchLP")
            Return 1
        End If
        ' 順番待ち: ロックファイル (中身は持ち主のプロセスID) を新しく作れたら番。持ち主がもういなければ消す
        Dim lockFile As String = Path.Combine(Path.GetTempPath, "BatchLP.lock")
        Do
            Try
                Using sw As New StreamWriter(New FileStream(lockFile, FileMode.CreateNew))
                    sw.Write(Process.GetCurrentProcess.Id)
                End Using
                Exit Do
            Catch ex As IOException
                Try
                    Process.GetProcessById(CInt(File.ReadAllText(lockFile)))
                Catch ex2 As ArgumentException
                    File.Delete(lockFile)
                Catch ex2 As Exception
                End Try
            End Try
            Threading.Thread.Sleep(500)
        Loop
        Dim p As New Process()
        ' Mono では "…\BatchLP.exe" で起動されると BaseDirectory が一つ上になるので、自分の場所から求める
        p.StartInfo.FileName = Path.Combine(Path.GetDirectoryName(Reflection.Assembly.GetEntryAssembly().Location.Replace("\"c, Path.DirectorySeparatorChar)), "ChainLP.exe")
        p.StartInfo.Arguments = String.Join(" ", Array.ConvertAll(args, Function(a) """" & a.Replace("""", "") & """"))
        p.StartInfo.UseShellExecute = False
        Try
            p.Start()
            p.WaitForExit()
            Return p.ExitCode
        Finally
            File.Delete(lockFile)
        End Try
    End Function
End Module
