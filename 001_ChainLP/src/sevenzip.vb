' Declares the 7-ZIP32.DLL exports that Arc uses for 7-Zip archives: version, open, close, entry
' search, command calls, and in-memory extract and compress. SevenZipExtract and
' SevenZipCreateFolder both name the SevenZip export through EntryPoint, and SevenZip reaches it
' by its own name. All three therefore call one function, which takes a command line and a
' StringBuilder for output sized by dwSize.
Imports System
Imports System.Runtime.InteropServices


''' <summary>
''' Every member is a P/Invoke declaration; its empty body never runs, because the DLL supplies the
''' code.
''' </summary>
Public Class SevenZip
    ' 7-ZIP32.dll のエントリーポイントを宣言します

    ' 7-ZIP32.DLLのバージョン取得
    <DllImport("7-ZIP32.DLL", CharSet:=CharSet.Ansi)> _
    Public Shared Function SevenZipGetVersion() As Short

    End Function

    ' アーカイブを開く
    <DllImport("7-ZIP32.DLL", CharSet:=CharSet.Ansi)> _
    Public Shared Function SevenZipOpenArchive(hwnd As IntPtr, ByVal szFileName As String, dwMode As System.UInt32) As IntPtr

    End Function

    ' アーカイブを閉じる
    <DllImport("7-ZIP32.DLL", CharSet:=CharSet.Ansi)> _
    Public Shared Function SevenZipCloseArchive(harc As Integer) As Integer

    End Function

    ' 最初の個別ファイルを見つける
    <DllImport("7-ZIP32.DLL", CharSet:=CharSet.Ansi)> _
    Public Shared Function SevenZipFindFirst(harc As Integer, ByVal szWildName As String, ByRef lpSubInfo As Arc.INDIVIDUALINFO) As UShort

    End Function

    ' 次の個別ファイルを見つける
    <DllImport("7-ZIP32.DLL", CharSet:=CharSet.Ansi)> _
    Public Shared Function SevenZipFindNext(harc As Integer, ByRef lpSubInfo As Arc.INDIVIDUALINFO) As UShort

    End Function

    ' アーカイブから取り出す
    <DllImport("7-ZIP32.DLL", EntryPoint:="SevenZip", CharSet:=CharSet.Ansi)> _
    Public Shared Function SevenZipExtract(hwnd As IntPtr, ByVal szCmdLine As String, ByVal szOutput As System.Text.StringBuilder, dwSize As Integer) As Integer

    End Function

    ' ファイルをアーカイブに格納する
    <DllImport("7-ZIP32.DLL", CharSet:=CharSet.Ansi)> _
    Public Shared Function SevenZip(hWnd As IntPtr, ByVal szCmdLine As String, szOutput As System.Text.StringBuilder, dwSize As Integer) As Integer

    End Function

    ' アーカイブしながらフォルダを作成する
    <DllImport("7-ZIP32.DLL", EntryPoint:="SevenZip", CharSet:=CharSet.Ansi)> _
    Public Shared Function SevenZipCreateFolder(hwnd As IntPtr, ByVal szCmdLine As String, szOutput As System.Text.StringBuilder, dwSize As Integer) As Integer
    End Function

    ''' <summary>
    ''' Arc.ExtractMem_Mutex sends SevenZip mode here. lpBuffer is the first byte of the caller's
    ''' array, which is filled up to dwSize bytes.
    ''' </summary>
    <DllImport("7-ZIP32.DLL", CharSet:=CharSet.Ansi)> _
    Public Shared Function SevenZipExtractMem(hWnd As IntPtr, ByVal szCmdLine As String, ByRef lpBuffer As Byte, dwSize As UInteger, ByRef lpTime As UInteger, ByRef lpwAttr As UShort, _
                                               ByRef lpdwWriteSize As UInteger) As Integer

    End Function

    ''' <summary>
    ''' Reached from Arc.CompressMem, with the same argument layout as SevenZipExtractMem; here
    ''' lpBuffer supplies the data.
    ''' </summary>
    <DllImport("7-ZIP32.DLL", CharSet:=CharSet.Ansi)> _
    Public Shared Function SevenZipCompressMem(hWnd As IntPtr, ByVal szCmdLine As String, ByRef lpBuffer As Byte, dwSize As UInteger, ByRef lpTime As UInteger, ByRef lpwAttr As UShort, _
                                               ByRef lpdwWriteSize As UInteger) As Integer

    End Function


End Class
