Imports System.Drawing

Partial Public Class CAozora
    ''' <summary>
    ''' 遷移定義に使用するフォントデータ
    ''' </summary>
    Public Structure sFont
        ''' <summary>フォントデータ</summary>
        Public Font As Font
        ''' <summary>横半角幅×文字サイズ（点）</summary>
        Public Width As Integer
        ''' <summary>高さ×文字サイズ（点）</summary>
        Public Height As Integer
        ''' <summary>傍点横半角幅×文字サイズ（点）</summary>
        Public SkipWidth As Integer
        ''' <summary>傍点高さ×文字サイズ（点）</summary>
        Public SkipHeight As Integer
    End Structure

End Class
