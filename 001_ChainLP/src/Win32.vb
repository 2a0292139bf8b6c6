' Declares shared Win32 entry points for a message box with a "don't show again" checkbox, console
' attach and detach, and window minimizing, plus flag values to pass as the message box's uType.
Option Explicit On
Option Strict On

Imports System.Runtime.InteropServices


Public Class Win32

    ''' <summary>
    ''' All three strings are marshalled as ANSI; the result is the button the user chose, or
    ''' iDefault when the box has been suppressed through the registry value.
    ''' </summary>
    <DllImport("shlwapi.dll", EntryPoint:="SHMessageBoxCheckA", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Public Shared Function SHMessageBoxCheck(hwnd As IntPtr, <MarshalAs(UnmanagedType.LPStr)> pszText As String, <MarshalAs(UnmanagedType.LPStr)> pszTitle As String, uType As UInteger, iDefault As Integer, <MarshalAs(UnmanagedType.LPStr)> pszRegVal As String) As Integer
    End Function

    ''' <summary>
    ''' Same signature as above, but bound by export ordinal 185 rather than by name.
    ''' </summary>
    <DllImport("shlwapi.dll", EntryPoint:="#185", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Public Shared Function SHMessageBoxCheck2000(hwnd As IntPtr, <MarshalAs(UnmanagedType.LPStr)> pszText As String, <MarshalAs(UnmanagedType.LPStr)> pszTitle As String, uType As UInteger, iDefault As Integer, <MarshalAs(UnmanagedType.LPStr)> pszRegVal As String) As Integer
    End Function

    <DllImport("kernel32.dll")> Public Shared Function AttachConsole(dwProcessId As UInteger) As Boolean
    End Function

    <DllImport("kernel32.dll")> Public Shared Function FreeConsole() As Boolean
    End Function

    <DllImport("user32.dll", CharSet:=CharSet.Auto)> Public Shared Function CloseWindow(hwnd As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' Flags combine with Or, e.g. MB_YESNO Or MB_ICONQUESTION gives &amp;H24; icon values share
    ''' bits (&amp;H30 = &amp;H10 Or &amp;H20), so pick one icon.
    ''' </summary>
    Public Enum MessageBoxCheckFlags As Integer
        MB_OK = &H0
        MB_OKCANCEL = &H1
        MB_YESNO = &H4
        MB_ICONHAND = &H10
        MB_ICONQUESTION = &H20
        MB_ICONEXCLAMATION = &H30
        MB_ICONINFORMATION = &H40
    End Enum
End Class
