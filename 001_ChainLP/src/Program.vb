Imports System.IO
Imports System.Globalization
Imports System.Threading

''' <summary>
''' 起動
''' </summary>
Public Class Program
    ''' <summary>
    ''' ChainLP.exe [ファイル|フォルダ|プロジェクト.clp]
    ''' </summary>
    <STAThread()>
    Public Shared Sub Main(ByVal args As String())
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)
        SetLanguage(YenMark(GetAppPath) & frmMain.DEFAULT_INI)
        If args.Length > 0 Then BatchInputFile = args(0)
        Application.Run(New frmMain)
    End Sub

    ''' <summary>
    ''' 言語設定(LANG)を画面の作成前に反映
    ''' </summary>
    Public Shared Sub SetLanguage(ByVal iniFile As String)
        If Not File.Exists(iniFile) Then Exit Sub
        For Each line As String In File.ReadAllLines(iniFile, System.Text.Encoding.UTF8)
            If line.Contains("=") AndAlso line.Substring(0, line.IndexOf("=")).Trim.ToUpper = "LANG" Then
                Select Case UCase(line.Substring(line.IndexOf("=") + 1))
                    Case "JP", "JA"
                        Thread.CurrentThread.CurrentUICulture = New CultureInfo("ja-JP")
                    Case "EN"
                        Thread.CurrentThread.CurrentUICulture = New CultureInfo("en")
                End Select
            End If
        Next
    End Sub
End Class
