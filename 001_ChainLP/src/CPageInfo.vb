Partial Public Class CAozora
    Partial Public Class CPageInfo
        ''' <summary>しおりタイプ</summary>
        Public Enum eAozoraOutlineMode
            ''' <summary>親子構造</summary>
            Down
            ''' <summary>連番</summary>
            Num
            ''' <summary>親子構造と連番</summary>
            Both
            ''' <summary>見出しのみ</summary>
            Midashi
        End Enum

        ''' <summary>
        ''' 寄せ基準
        ''' </summary>
        Public Enum eFigureAlign
            ''' <summary>左基準</summary>
            Left
            ''' <summary>下基準</summary>
            Bottom
        End Enum
    End Class
End Class
