' ComponentAce zlib (ComponentAce.Compression.Libs.zlib) の代替。呼び出し側が使う分だけを SharpZipLib に渡す。
' ZOutputStream(Stream) は書き込まれた zlib データを展開し、ZOutputStream(Stream, level) は圧縮して out に書く。
Imports System.IO
Imports ICSharpCode.SharpZipLib.Zip.Compression

Namespace ComponentAce.Compression.Libs.zlib

    Public NotInheritable Class zlibConst
        ''' <summary>
        ''' Only this level is defined in this stub; the library's zlibConst also carries the other
        ''' levels, the flush modes and the return codes.
        ''' </summary>
        Public Const Z_BEST_COMPRESSION As Integer = 9
    End Class

    Public Class ZOutputStream
        Inherits Stream

        Private outStream As Stream
        Private def As Deflater  '圧縮時
        Private inf As Inflater  '展開時
        Private tmp(16383) As Byte
        Private bFinished As Boolean = False

        Public Sub New(ByVal out As Stream)
            outStream = out
            inf = New Inflater(False)
        End Sub

        Public Sub New(ByVal out As Stream, ByVal level As Integer)
            outStream = out
            def = New Deflater(level, False)
        End Sub

        Public ReadOnly Property TotalOut As Long
            Get
                Return If(def IsNot Nothing, def.TotalOut, inf.TotalOut)
            End Get
        End Property

        Public Overrides Sub Write(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer)
            If def IsNot Nothing Then def.SetInput(buffer, offset, count) Else inf.SetInput(buffer, offset, count)
            Pump()
        End Sub

        ' 出せるだけ出力する
        Private Sub Pump()
            Do
                Dim n As Integer = If(def IsNot Nothing, def.Deflate(tmp), inf.Inflate(tmp))
                If n <= 0 Then Exit Do
                outStream.Write(tmp, 0, n)
            Loop
        End Sub

        Public Sub finish()
            If bFinished Then Exit Sub
            bFinished = True
            If def IsNot Nothing Then def.Finish()
            Pump()
            outStream.Flush()
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso outStream IsNot Nothing Then
                Try
                    finish()
                Finally
                    outStream.Close()
                    outStream = Nothing
                End Try
            End If
            MyBase.Dispose(disposing)
        End Sub

        Public Overrides Sub Flush()
            outStream.Flush()
        End Sub

        Public Overrides ReadOnly Property CanRead As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property CanSeek As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property CanWrite As Boolean
            Get
                Return True
            End Get
        End Property
        Public Overrides ReadOnly Property Length As Long
            Get
                Throw New NotSupportedException
            End Get
        End Property
        Public Overrides Property Position As Long
            Get
                Throw New NotSupportedException
            End Get
            Set(ByVal value As Long)
                Throw New NotSupportedException
            End Set
        End Property
        Public Overrides Function Read(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer) As Integer
            Throw New NotSupportedException
        End Function
        Public Overrides Function Seek(ByVal offset As Long, ByVal origin As SeekOrigin) As Long
            Throw New NotSupportedException
        End Function
        Public Overrides Sub SetLength(ByVal value As Long)
            Throw New NotSupportedException
        End Sub
    End Class

End Namespace
