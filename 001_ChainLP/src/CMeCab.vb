' Converts Japanese text into readings by calling the MeCab native library through P/Invoke.
' Kanji2Yomi optionally narrows full-width letters and digits, creates a MeCab instance, parses
' the text line by line, and builds the result from each token's second-to-last feature field.
' Tokens are joined directly, or with spaces when wakati is set. The instance is destroyed once
' all lines are parsed.
Imports System.Runtime.InteropServices
Imports System.IO

Public Class CMeCab
    Private Const LIBMECABPATH As String = "C:\Program Files\MeCab\bin\libmecab.dll"

    ' mecab_t *mecab_new2 (const char *arg);
    <DllImport(LIBMECABPATH, EntryPoint:="mecab_new2", CharSet:=CharSet.Ansi)> _
    Public Shared Function mecab_new2(ByVal arg As String) As IntPtr
    End Function

    ' const char *mecab_sparse_tostr (mecab_t *m, const char *str);
    <DllImport(LIBMECABPATH, EntryPoint:="mecab_sparse_tostr", CharSet:=CharSet.Ansi)> _
    Public Shared Function mecab_sparse_tostr(ByVal m As IntPtr, ByVal str As String) As IntPtr
    End Function

    <DllImport(LIBMECABPATH, EntryPoint:="mecab_destroy")> _
    Public Shared Sub mecab_destroy(ByVal m As IntPtr)
    End Sub

    ''' <summary>
    ''' An empty txt returns "" before the native library is touched. With SubIME set, each token is
    ''' also passed through CTextConv.Kanji2Yomi together with hWnd.
    ''' </summary>
    Public Shared Function Kanji2Yomi(ByVal hWnd As IntPtr, ByVal txt As String, ByVal han As Boolean, ByVal wakati As Boolean, ByVal SubIME As Boolean) As String
        If txt = "" Then Return ""
        If han Then
            Dim buf As String = ""
            Dim i As Integer
            For i = 0 To txt.Length - 1
                Dim c As String = txt(i)
                ' Only full-width A–Z, a–z and 0–9 are narrowed; every other character, including
                ' full-width punctuation, is kept as it is.
                If c >= "Ａ" And c <= "Ｚ" Then
                    buf &= StrConvEX(c, VbStrConv.Narrow)
                ElseIf c >= "ａ" And c <= "ｚ" Then
                    buf &= StrConvEX(c, VbStrConv.Narrow)
                ElseIf c = "０" Or (c >= "１" And c <= "９") Then
                    buf &= StrConvEX(c, VbStrConv.Narrow)
                Else
                    buf &= c
                End If
            Next i
            txt = buf
        End If

        Dim ret As String = ""
        Dim hNew As IntPtr
        Try
            ' If the library fails to load or the instance cannot be created, the whole call
            ' returns an empty string.
            hNew = mecab_new2("")
            If hNew = IntPtr.Zero Then Return ""
        Catch ex1 As Exception
            Return ""
        End Try

        Dim sr As StringReader = New StringReader(txt)
        While sr.Peek() > 0
            Dim oneline As String = sr.ReadLine

            Dim p1 As IntPtr = mecab_sparse_tostr(hNew, oneline)
            Dim r1 As String = Marshal.PtrToStringAnsi(p1)
            If r1 <> "" Then
                r1 = r1.Replace(vbLf, vbCrLf)
                Dim sr0 As StringReader = New StringReader(r1)
                While sr0.Peek() > 0
                    Dim oneline0 As String = sr0.ReadLine
                    If Not oneline0 Is Nothing Then
                        If oneline0.Length > 0 Then
                            ' A comma token would break the split below, so it is appended
                            ' literally instead.
                            If oneline0.Substring(0, 1) = "," Then
                                If ret = "" Or wakati = False Then
                                    ret &= ","
                                Else
                                    ret &= " ,"
                                End If
                            Else
                                Dim sp() As String
                                ' Splitting on both tabs and commas puts the surface form in sp(0)
                                ' and the features after it; for "A\tx,y,R,P", sp(3) = "R" is
                                ' taken.
                                sp = oneline0.Split(","c, CChar(vbTab))
                                If sp.Length > 1 Then
                                    Dim str As String = sp(sp.Length - 2)
                                    ' A "*" feature field means no value, so the surface form is
                                    ' used instead.
                                    If str = "*" Then str = sp(0)
                                    If SubIME Then
                                        str = CTextConv.Kanji2Yomi(hWnd, str, True)
                                    End If

                                    ' Without wakati the tokens run together; with it, a space
                                    ' goes before every token except the first one in ret.
                                    If ret = "" Or wakati = False Then
                                        ret &= str
                                    Else
                                        ret &= " " & str
                                    End If
                                Else
                                    ' A line with no tab or comma, such as MeCab's end-of-sentence
                                    ' marker, becomes a line break.
                                    ret &= vbCrLf
                                End If
                            End If
                        End If
                    End If
                End While
            End If
        End While
        sr.Close()
        mecab_destroy(hNew)
        ret = CTextConv.TrimDoubleSpace(ret)
        Return ret
    End Function
End Class
