Imports System.IO
Imports System.Globalization
Imports System.Threading

''' <summary>
''' 起動
''' </summary>
Public Class Program
    ''' <summary>
    ''' ChainLP.exe [ファイル|フォルダ|プロジェクト.clp]
    ''' ChainLP.exe 入力 出力 書名 書名読み 著者 著者読み プロファイル text|graphics (バッチ)
    ''' </summary>
    <STAThread()>
    Public Shared Function Main(ByVal args As String()) As Integer
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)
        ' The UI culture must be set before any form is constructed so that the forms load their
        ' resources in the chosen language.
        SetLanguage(YenMark(GetAppPath) & frmMain.DEFAULT_INI)
        ' Exactly eight arguments select batch mode. Any other non-zero count opens the window
        ' with only the first argument as input.
        If args.Length = 8 Then
            ' Only the input and output are made absolute. The remaining arguments are titles,
            ' readings, a profile name and a mode word.
            args(0) = FullPath(args(0)) : args(1) = FullPath(args(1))
            ' The batch result becomes the process exit code.
            Return RunBatch(args)
        End If
        If args.Length > 0 Then BatchInputFile = FullPath(args(0))
        Application.Run(New frmMain)
        Return 0
    End Function

    ''' <summary>
    ''' 引数のファイル・フォルダをフルパスにする(URLはそのまま)
    ''' </summary>
    Private Shared Function FullPath(ByVal s As String) As String
        ' Empty strings and URLs are returned untouched, since GetFullPath would reject an empty
        ' string.
        If s = "" Or s.Contains("://") Then Return s
        Return Path.GetFullPath(s)
    End Function

    ''' <summary>
    ''' バッチモード: 進行をfrmBatchとコンソールに出し、終了コードを返す
    ''' </summary>
    Public Shared Function RunBatch(ByVal args As String()) As Integer
        ' bBatch is set before the form exists so that conversion code skips the save dialog and
        ' reports to the console.
        bBatch = True
        Try
            ' UInteger.MaxValue is ATTACH_PARENT_PROCESS, which attaches to the console of the
            ' launching process. Failure is ignored and the run continues without console output.
            Win32.AttachConsole(UInteger.MaxValue)
        Catch ex As Exception
        End Try
        Dim log As New frmBatch
        Dim con As TextWriter = Console.Out
        ' All Console output during the run goes through BatchWriter to both the console and the
        ' log window. The original writer is restored after conversion.
        Console.SetOut(New BatchWriter(con, log))
        Dim main As New frmMain
        main.ShowInTaskbar = False
        main.WindowState = FormWindowState.Minimized
        ' The main form is shown minimised and kept off the taskbar, because the conversion reads
        ' its controls and pumps messages through them.
        main.Show()
        ' Exit codes are 0 for success, 1 for a failed or stopped conversion, 2 for missing input,
        ' 3 for input that would not open, and 4 for an unknown output type.
        Dim ret As Integer = main.BatchConvert(args, log)
        main.Close()
        log.Close()
        Console.SetOut(con)
        Return ret
    End Function

    ''' <summary>
    ''' コンソールとバッチ画面の両方に書く
    ''' </summary>
    Private Class BatchWriter
        Inherits TextWriter
        Private con As TextWriter
        Private log As frmBatch
        Private line As New System.Text.StringBuilder
        Public Sub New(ByVal con As TextWriter, ByVal log As frmBatch)
            Me.con = con
            Me.log = log
        End Sub
        Public Overrides ReadOnly Property Encoding As System.Text.Encoding
            Get
                Return con.Encoding
            End Get
        End Property
        ''' <summary>
        ''' Only Write(Char) is overridden. The TextWriter base class routes string writes and
        ''' WriteLine through it one character at a time, so every character reaches both outputs.
        ''' </summary>
        Public Overrides Sub Write(ByVal value As Char)
            con.Write(value)
            ' A line feed completes a line for the log, and carriage returns are dropped so CRLF
            ' yields one clean line. The log may already be closed, hence the IsDisposed check.
            If value = ControlChars.Lf Then
                If Not log.IsDisposed Then log.AddMsg(line.ToString)
                line.Clear()
            ElseIf value <> ControlChars.Cr Then
                line.Append(value)
            End If
        End Sub
    End Class

    ''' <summary>
    ''' 言語設定(LANG)を画面の作成前に反映
    ''' </summary>
    Public Shared Sub SetLanguage(ByVal iniFile As String)
        If Not File.Exists(iniFile) Then Exit Sub
        For Each line As String In File.ReadAllLines(iniFile, System.Text.Encoding.UTF8)
            ' The key is matched without regard to case or surrounding spaces. The value is not
            ' trimmed, so "LANG = EN" matches nothing. Every LANG line is applied in turn, so the
            ' last one wins.
            If line.Contains("=") AndAlso line.Substring(0, line.IndexOf("=")).Trim.ToUpper = "LANG" Then
                Select Case UCase(line.Substring(line.IndexOf("=") + 1))
                    Case "JP", "JA"
                        ' Only the UI culture changes, so resource lookup follows LANG while
                        ' number and date formatting keep the system culture.
                        Thread.CurrentThread.CurrentUICulture = New CultureInfo("ja-JP")
                    Case "EN"
                        Thread.CurrentThread.CurrentUICulture = New CultureInfo("en")
                End Select
            End If
        Next
    End Sub
End Class
