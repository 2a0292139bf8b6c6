' kindlegen.exe の代わり (Amazon の kindlegen は入手できない)。
' kindlegen.exe <file>.opf [-c0|-c1|-c2] [-locale en|ja] : 同じフォルダに <file>.mobi を作る。
' 変換は calibre の ebook-convert に任せ、その出力をそのまま標準出力に流す。
' 終了コードは本物に合わせて 0 = 成功, 2 = エラー。
Imports System.IO

Module kindlegen
    Function Main(args As String()) As Integer
        Dim opf As String = ""
        Dim opts As String = ""
        For i As Integer = 0 To args.Length - 1
            ' Only -c0 is mapped. -c1 and -c2 fall through and are ignored, so ebook-convert
            ' compresses as it does by default, whereas kindlegen picks standard or huffdic
            ' compression from them.
            If args(i) = "-c0" Then
                opts &= " --dont-compress"
            ElseIf args(i) = "-locale" Then
                i += 1
            ElseIf Not args(i).StartsWith("-") Then
                opf = args(i)
            End If
        Next
        If opf = "" OrElse Not File.Exists(opf) Then
            Console.WriteLine("Usage: kindlegen <file>.opf [-c0|-c1|-c2] [-locale en|ja]")
            Return 2
        End If
        Dim mobi As String = Path.ChangeExtension(Path.GetFullPath(opf), ".mobi")
        If File.Exists(mobi) Then File.Delete(mobi)

        Dim p As New Process()
        p.StartInfo.FileName = "ebook-convert"
        p.StartInfo.Arguments = """" & Path.GetFullPath(opf) & """ """ & mobi & """" & opts
        p.StartInfo.UseShellExecute = False
        p.StartInfo.RedirectStandardOutput = True
        p.StartInfo.RedirectStandardError = True
        If Environment.GetEnvironmentVariable("QT_QPA_PLATFORM") = "" Then p.StartInfo.EnvironmentVariables("QT_QPA_PLATFORM") = "offscreen"
        AddHandler p.OutputDataReceived, Sub(s, e) If e.Data IsNot Nothing Then Console.WriteLine(e.Data)
        AddHandler p.ErrorDataReceived, Sub(s, e) If e.Data IsNot Nothing Then Console.WriteLine(e.Data)
        Try
            p.Start()
        Catch ex As Exception
            Console.WriteLine("Error: ebook-convert (calibre) could not be started: " & ex.Message)
            Return 2
        End Try
        p.BeginOutputReadLine()
        p.BeginErrorReadLine()
        p.WaitForExit()
        If p.ExitCode = 0 AndAlso File.Exists(mobi) Then
            Console.WriteLine("Mobi file built: " & mobi)
            Return 0
        End If
        Console.WriteLine("Error: ebook-convert failed (exit code " & p.ExitCode & ")")
        Return 2
    End Function
End Module
