' Two lookup tables are built from text files and used to rewrite text. CAccent reads
' tab-separated entries into tables of two- and three-character keys, and ChangeText replaces
' matching character runs inside 〔…〕 spans. CGaiji reads comma-separated entries into tables keyed
' by description and by number. ConvGaiji writes the "character,description,number" lines that
' CGaiji.LoadINI reads back.
Imports System.IO
Imports System.Text
Public Class CAccent
    Public Table3 As SortedList = New SortedList
    Public Table2 As SortedList = New SortedList


    ''' <summary>
    ''' Returns False only if the file cannot be opened. Column 2 becomes the key and column 1 the
    ''' value. Lines without a tab or with fewer than three columns are skipped, and for duplicate
    ''' keys the first line wins.
    ''' </summary>
    Public Function LoadINI(ByVal filename As String) As Boolean
        Table3.Clear()
        Table2.Clear()

        Dim fs As StreamReader

        Try
            fs = New StreamReader(filename, True)
        Catch ex As Exception
            Return False
        Finally
        End Try

        Try
            While fs.EndOfStream = False
                Dim str As String
                Dim K, gw As String

                str = fs.ReadLine()
                If str.Contains(vbTab) = False Then Continue While
                Dim sp() As String = str.Split(CChar(vbTab))
                If sp.Length < 3 Then Continue While
                K = sp(2)
                gw = sp(1)
                ' Keys of exactly three characters go to Table3, and keys of any other length go
                ' to Table2, which ChangeText only looks up by two characters.
                If K.Length = 3 Then
                    If Table3.ContainsKey(K) = False Then
                        Table3.Add(K, gw)
                    End If
                Else
                    If Table2.ContainsKey(K) = False Then
                        Table2.Add(K, gw)
                    End If
                End If

            End While
        Finally
            fs.Close()
            fs.Dispose()
        End Try

        Return True
    End Function
    ''' <summary>
    ''' On 〔 the bracket is held back. If the next character is not a space or English character,
    ''' the bracket is written out literally and the span ends; otherwise lookups run until 〕, which
    ''' is dropped.
    ''' </summary>
    Public Function ChangeText(ByVal line As String) As String
        If line = "" Then Return ""

        If Not line.Contains("〔") Then Return line

        Dim result As String = ""
        Dim JTai As Boolean = False
        Dim JHen As Boolean = False

        For i As Integer = 0 To line.Length - 1
            Dim chr As String = line.Substring(i, 1)
            Select Case chr
                Case "〔"

                    JTai = True
                    JHen = True
                Case "〕"
                    If JTai Then
                        JTai = False
                    Else
                        result &= chr
                    End If
                Case Else
                    If JTai Then
                        If JHen Then
                            Select Case CAozora.IsCharMode(chr)
                                Case CAozora.eCharMode.Space, CAozora.eCharMode.English
                                    JHen = False
                                Case Else
                                    result &= "〔"
                                    result &= chr
                                    JTai = False
                                    JHen = False
                                    Continue For
                            End Select
                        End If
                        ' For "〔xyz〕" where only "xy" is in Table2: the three-character key "xyz"
                        ' misses, "xy" matches and its value is appended, y is skipped, z is
                        ' copied, and 〕 is removed.
                        Dim K2, K3 As String
                        Dim K2H As String = ""
                        Dim K3H As String = ""
                        If i < (line.Length - 1) Then K2H = line.Substring(i + 1, 1)
                        If i < (line.Length - 2) Then K3H = line.Substring(i + 2, 1)
                        K3 = chr & K2H & K3H
                        ' Near the end of the line the lookahead strings are empty, so a short key
                        ' fails the length check instead of matching a shorter entry.
                        If K3.Length = 3 Then
                            If Table3.ContainsKey(K3) Then
                                '在った
                                result &= Table3(K3)
                                i += 2
                                Continue For
                            End If
                        End If
                        K2 = chr & K2H
                        If K2.Length = 2 Then
                            If Table2.ContainsKey(K2) Then
                                result &= Table2(K2)
                                i += 1
                                Continue For
                            End If
                        End If
                    End If
                    result &= chr
            End Select
        Next
        Return result
    End Function
End Class

Public Class CGaiji
    Public Table As SortedList = New SortedList
    Public NumTable As SortedList = New SortedList

    ''' <summary>
    ''' Lines with a comma map column 1 to column 0 in Table. If there is a third column, column 2
    ''' also maps to column 0 in NumTable. For duplicates the first entry is kept.
    ''' </summary>
    Public Function LoadINI(ByVal filename As String) As Boolean
        Table.Clear()
        NumTable.Clear()

        Dim fs As StreamReader

        Try
            fs = New StreamReader(filename, True)
        Catch ex As Exception
            Return False
        Finally
        End Try

        While fs.EndOfStream = False



            Dim str As String
            str = fs.ReadLine()
            If str.Contains(",") Then
                Dim sp() As String = str.Split(CChar(","))
                Dim K = sp(1)
                Dim val = sp(0)
                If Table.ContainsKey(K) = False Then
                    Table.Add(K, val)
                End If
                If sp.Length > 2 Then
                    Dim num = sp(2)
                    If NumTable.ContainsKey(num) = False Then
                        NumTable.Add(num, val)
                    End If
                End If
            End If

        End While

        fs.Close()
        fs.Dispose()

        Return True
    End Function


    ''' <summary>
    ''' For each line containing "※［＃" followed later by "、", one entry is written in the column
    ''' order LoadINI expects.
    ''' </summary>
    Public Shared Sub ConvGaiji(inpfIle As String, outfile As String)

        Dim FS As New System.IO.StreamReader(inpfIle, True)
        Dim FSO As New System.IO.StreamWriter(outfile, False, Encoding.UTF8)


        While FS.EndOfStream = False
            Dim str As String
            Dim pos As Integer = 0
            Dim pos2 As Integer


            str = FS.ReadLine()
            ' InStr positions are 1-based, so Substring(pos + 2) starts just after ＃, and pos - 2
            ' is the character before ※.
            pos = InStr(str, "※［＃")
            pos2 = InStr(str, "、")
            Dim pos3 As Integer
            pos3 = InStr(str, "］")
            If pos > 0 And pos2 > pos Then
                Dim c As String = str.Substring(0, 1)
                If c = " " Or c = "　" Or c = "★" Then
                    c = str.Substring(pos - 2, 1)
                End If
                ' The length pos2 - pos - 3 stops just before 、. If ］ appears earlier, the
                ' description is cut there.
                Dim gw As String = str.Substring(pos + 2, pos2 - pos - 3)
                If gw.Contains("］") Then
                    gw = gw.Substring(0, InStr(gw, "］") - 1)
                End If
                Dim num As String = ""

                ' The number is taken from just after 、 up to just before ］, only if it has at
                ' least two characters. It is kept only if it starts with a digit or 第.
                If pos3 > 0 And pos3 - pos2 - 1 > 1 Then
                    num = str.Substring(pos2, pos3 - pos2 - 1)
                    Dim st As String = num.Substring(0, 1)
                    If (Not IsNumeric(st)) And (st <> "第") Then
                        num = ""
                    End If
                End If

                Dim ByteArr() As [Byte] = Encoding.Unicode.GetBytes(c)
                ' With little-endian UTF-16, byte 1 is the high byte of the first code unit. The
                ' line is written only when the character lies above U+00FF.
                If (ByteArr(1) <> 0) And (c <> " ") And (c <> "　") Then
                    FSO.Write(c)
                    FSO.Write(",")
                    FSO.Write(gw)
                    FSO.Write(",")
                    Try
                        FSO.WriteLine(num)
                    Catch ex As Exception
                    End Try
                End If
            End If
        End While
        FS.Close()
        FS.Dispose()

        FSO.Close()
        FSO.Dispose()
    End Sub

End Class
