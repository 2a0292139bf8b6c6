' Declares the UNRAR32.DLL exports that Arc calls in Rar mode: version, open, close, entry search,
' command execution, and in-memory extract and compress. Strings are passed as ANSI, and the
' search calls return INDIVIDUALINFO records by reference.
Imports System
Imports System.Runtime.InteropServices


Public Class Unrar

    ' UNRAR32.dll のエントリーポイントを宣言します
    ' UNRAR32.DLLのバージョン取得
    <DllImport("UNRAR32.DLL", CharSet:=CharSet.Ansi)> _
    Public Shared Function UnrarGetVersion() As Short

    End Function
    ''' <summary>
    ''' Returns an archive handle, 0 on failure. Arc narrows it with CInt before passing it to the
    ''' calls declared with Integer handles.
    ''' </summary>
    <DllImport("UNRAR32.DLL", CharSet:=CharSet.Ansi)> _
    Public Shared Function UnrarOpenArchive(hwnd As IntPtr, ByVal szFileName As String, dwMode As System.UInt32) As IntPtr

    End Function
    <DllImport("UNRAR32.DLL", CharSet:=CharSet.Ansi)> _
    Public Shared Function UnrarCloseArchive(harc As Integer) As Integer

    End Function
    ''' <summary>
    ''' Fills the Arc.INDIVIDUALINFO record by reference; GetArchiveList treats a 0 result as an
    ''' entry found.
    ''' </summary>
    <DllImport("UNRAR32.DLL", CharSet:=CharSet.Ansi)> _
    Public Shared Function UnrarFindFirst(harc As Integer, ByVal szWildName As String, ByRef lpSubInfo As Arc.INDIVIDUALINFO) As UShort

    End Function
    <DllImport("UNRAR32.DLL", CharSet:=CharSet.Ansi)> _
    Public Shared Function UnrarFindNext(harc As Integer, ByRef lpSubInfo As Arc.INDIVIDUALINFO) As UShort

    End Function

    ''' <summary>
    ''' EntryPoint maps this name to the DLL's Unrar export, which Arc.Melt and Arc.Compress call
    ''' with a command line.
    ''' </summary>
    <DllImport("UNRAR32.DLL", EntryPoint:="Unrar", CharSet:=CharSet.Ansi)> _
    Public Shared Function UnrarCommand(hwnd As IntPtr, ByVal szCmdLine As String, ByVal szOutput As String, dwSize As Integer) As Integer

    End Function
    ''' <summary>
    ''' lpBuffer is the first byte of the caller's buffer, passed by reference, and dwSize is its
    ''' length.
    ''' </summary>
    <DllImport("UNRAR32.DLL", CharSet:=CharSet.Ansi)> _
    Public Shared Function UnrarExtractMem(hWnd As IntPtr, ByVal szCmdLine As String, ByRef lpBuffer As Byte, dwSize As UInteger, ByRef lpTime As UInteger, ByRef lpwAttr As UShort, _
                                            ByRef lpdwWriteSize As UInteger) As Integer

    End Function
    <DllImport("UNRAR32.DLL", CharSet:=CharSet.Ansi)> _
    Public Shared Function UnrarCompressMem(hWnd As IntPtr, ByVal szCmdLine As String, ByRef lpBuffer As Byte, dwSize As UInteger, ByRef lpTime As UInteger, ByRef lpwAttr As UShort, _
                                            ByRef lpdwWriteSize As UInteger) As Integer

    End Function

End Class
