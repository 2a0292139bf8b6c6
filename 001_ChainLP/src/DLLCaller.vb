' Declares P/Invoke entry points into several native archiver DLLs, with one class of Shared
' functions per DLL and ANSI string marshalling throughout. The Unzip, SevenZip and Unlha classes
' share one call shape. A caller opens an archive to get a handle, walks its entries with
' FindFirst and then repeated FindNext calls that fill an Arc.INDIVIDUALINFO, and closes the
' handle. The command-line and in-memory calls take no archive handle. ZipJ and ZipE declare only
' a version query and one archiving call each.
Imports System.Windows.Forms
Imports System.Runtime.InteropServices

''' <summary>
''' Each declaration binds when it is first called: a missing UNZIP32.DLL makes the call throw
''' DllNotFoundException, and a missing export throws EntryPointNotFoundException.
''' </summary>
Public Class Unzip

	<DllImport("UNZIP32.DLL", CharSet:=CharSet.Ansi)> _
	Public Shared Function UnZipGetVersion() As Short
	End Function

	<DllImport("UNZIP32.DLL", CharSet:=CharSet.Ansi)> _
	Public Shared Function UnZipOpenArchive(ByVal hwnd As IntPtr, ByVal szFileName As String, ByVal dwMode As UInteger) As IntPtr
	End Function

	<DllImport("UNZIP32.DLL", CharSet:=CharSet.Ansi)> _
	Public Shared Function UnZipCloseArchive(ByVal harc As Integer) As Integer
	End Function

	<DllImport("UNZIP32.DLL", CharSet:=CharSet.Ansi)> _
	Public Shared Function UnZipFindFirst(ByVal harc As Integer, ByVal szWildName As String, ByRef lpSubInfo As Arc.INDIVIDUALINFO) As UShort
	End Function

	<DllImport("UNZIP32.DLL", CharSet:=CharSet.Ansi)> _
	Public Shared Function UnZipFindNext(ByVal harc As Integer, ByRef lpSubInfo As Arc.INDIVIDUALINFO) As UShort
	End Function

	<DllImport("UNZIP32.DLL", CharSet:=CharSet.Ansi)> _
	Public Shared Function UnZip(ByVal hwnd As IntPtr, ByVal szCmdLine As String, ByVal szOutput As String, ByVal dwSize As Integer) As Integer
	End Function

	<DllImport("UNZIP32.DLL", CharSet:=CharSet.Ansi)> _
	Public Shared Function UnZipExtractMem(ByVal hWnd As IntPtr, ByVal szCmdLine As String, ByRef lpBuffer As Byte, ByVal dwSize As UInt32, ByRef lpTime As UInt32, ByRef lpwAttr As UInt16, ByRef lpdwWriteSize As UInt32) As Integer
	End Function

	''' <summary>
	''' Export lookup is case-sensitive, so EntryPoint names the export UnZipCompressMem exactly,
	''' while the VB name differs from it in case.
	''' </summary>
	<DllImport("UNZIP32.DLL", EntryPoint:="UnZipCompressMem", CharSet:=CharSet.Ansi)> _
	Public Shared Function UnzipCompressMem(ByVal hWnd As IntPtr, ByVal szCmdLine As String, ByRef lpBuffer As Byte, ByVal dwSize As UInt32, ByRef lpTime As UInt32, ByRef lpwAttr As UInt16, ByRef lpdwWriteSize As UInt32) As Integer
	End Function
End Class


''' <summary>
''' Same call shape as Unzip, but bound to 7-ZIP32.DLL, so a handle from SevenZipOpenArchive stays
''' with the SevenZip functions.
''' </summary>
Public Class SevenZip

	<DllImport("7-ZIP32.DLL", CharSet:=CharSet.Ansi)> _
	Public Shared Function SevenZipGetVersion() As Short
	End Function

	<DllImport("7-ZIP32.DLL", CharSet:=CharSet.Ansi)> _
	Public Shared Function SevenZipOpenArchive(ByVal hwnd As IntPtr, ByVal szFileName As String, ByVal dwMode As UInteger) As IntPtr
	End Function

	<DllImport("7-ZIP32.DLL", CharSet:=CharSet.Ansi)> _
	Public Shared Function SevenZipCloseArchive(ByVal harc As Integer) As Integer
	End Function

	<DllImport("7-ZIP32.DLL", CharSet:=CharSet.Ansi)> _
	Public Shared Function SevenZipFindFirst(ByVal harc As Integer, ByVal szWildName As String, ByRef lpSubInfo As Arc.INDIVIDUALINFO) As UShort
	End Function

	<DllImport("7-ZIP32.DLL", CharSet:=CharSet.Ansi)> _
	Public Shared Function SevenZipFindNext(ByVal harc As Integer, ByRef lpSubInfo As Arc.INDIVIDUALINFO) As UShort
	End Function

	''' <summary>
	''' EntryPoint maps this VB name onto the DLL export named SevenZip.
	''' </summary>
	<DllImport("7-ZIP32.DLL", EntryPoint:="SevenZip", CharSet:=CharSet.Ansi)> _
	Public Shared Function SevenZipCommand(ByVal hwnd As IntPtr, ByVal szCmdLine As String, ByVal szOutput As String, ByVal dwSize As Integer) As Integer
	End Function

	<DllImport("7-ZIP32.DLL", CharSet:=CharSet.Ansi)> _
	Public Shared Function SevenZipExtractMem(ByVal hWnd As IntPtr, ByVal szCmdLine As String, ByRef lpBuffer As Byte, ByVal dwSize As UInt32, ByRef lpTime As UInt32, ByRef lpwAttr As UInt16, ByRef lpdwWriteSize As UInt32) As Integer
	End Function

	<DllImport("7-ZIP32.DLL", CharSet:=CharSet.Ansi)> _
	Public Shared Function SevenZipCompressMem(ByVal hWnd As IntPtr, ByVal szCmdLine As String, ByRef lpBuffer As Byte, ByVal dwSize As UInt32, ByRef lpTime As UInt32, ByRef lpwAttr As UInt16, ByRef lpdwWriteSize As UInt32) As Integer
	End Function
End Class

''' <summary>
''' Same call shape again, bound to UNLHA32.DLL.
''' </summary>
Public Class Unlha

	<DllImport("UNLHA32.DLL", CharSet:=CharSet.Ansi)> _
	Public Shared Function UnlhaGetVersion() As Short
	End Function

	<DllImport("UNLHA32.DLL", CharSet:=CharSet.Ansi)> _
	Public Shared Function UnlhaOpenArchive(ByVal hwnd As IntPtr, ByVal szFileName As String, ByVal dwMode As UInteger) As IntPtr
	End Function

	<DllImport("UNLHA32.DLL", CharSet:=CharSet.Ansi)> _
	Public Shared Function UnlhaCloseArchive(ByVal harc As Integer) As Integer
	End Function

	<DllImport("UNLHA32.DLL", CharSet:=CharSet.Ansi)> _
	Public Shared Function UnlhaFindFirst(ByVal harc As Integer, ByVal szWildName As String, ByRef lpSubInfo As Arc.INDIVIDUALINFO) As UShort
	End Function

	<DllImport("UNLHA32.DLL", CharSet:=CharSet.Ansi)> _
	Public Shared Function UnlhaFindNext(ByVal harc As Integer, ByRef lpSubInfo As Arc.INDIVIDUALINFO) As UShort
	End Function

	''' <summary>
	''' EntryPoint maps this VB name onto the DLL export named Unlha.
	''' </summary>
	<DllImport("UNLHA32.DLL", EntryPoint:="Unlha", CharSet:=CharSet.Ansi)> _
	Public Shared Function UnlhaCommand(ByVal hwnd As IntPtr, ByVal szCmdLine As String, ByVal szOutput As String, ByVal dwSize As Integer) As Integer
	End Function

	<DllImport("UNLHA32.DLL", CharSet:=CharSet.Ansi)> _
	Public Shared Function UnlhaExtractMem(ByVal hWnd As IntPtr, ByVal szCmdLine As String, ByRef lpBuffer As Byte, ByVal dwSize As UInt32, ByRef lpTime As UInt32, ByRef lpwAttr As UInt16, ByRef lpdwWriteSize As UInt32) As Integer
	End Function

	<DllImport("UNLHA32.DLL", CharSet:=CharSet.Ansi)> _
	Public Shared Function UnlhaCompressMem(ByVal hWnd As IntPtr, ByVal szCmdLine As String, ByRef lpBuffer As Byte, ByVal dwSize As UInt32, ByRef lpTime As UInt32, ByRef lpwAttr As UInt16, ByRef lpdwWriteSize As UInt32) As Integer
	End Function
End Class

''' <summary>
''' Binds ZIP32J.DLL and declares only the version query and the command call, with no handle-based
''' functions.
''' </summary>
Public Class ZipJ


	<DllImport("ZIP32J.DLL", CharSet:=CharSet.Ansi)> _
	Public Shared Function ZipGetVersion() As Short
	End Function

	<DllImport("ZIP32J.DLL", CharSet:=CharSet.Ansi)> _
	Public Shared Function Zip(ByVal hwnd As IntPtr, ByVal szCmdLine As String, ByVal szOutput As String, ByVal dwSize As Integer) As Integer
	End Function
End Class


''' <summary>
''' Binds ZIP32.DLL, which gets no command-string call here, so archiving goes through ZpArchive.
''' </summary>
Public Class ZipE


	<DllImport("ZIP32.DLL", CharSet:=CharSet.Ansi)> _
	Public Shared Function ZipGetVersion() As Short
	End Function

	''' <summary>
	''' argv is passed ByRef, so the native side receives a pointer to the caller's Arc.ZIPnames,
	''' and funame travels as an ANSI string.
	''' </summary>
	<DllImport("ZIP32.DLL", CharSet:=CharSet.Ansi)> _
	Public Shared Function ZpArchive( _
	ByVal hwnd As IntPtr, _
	ByVal funame As String, _
	ByRef argv As Arc.ZIPnames) As Integer
	End Function
End Class


Public Class Zlib1

End Class
