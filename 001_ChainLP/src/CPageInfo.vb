Partial Public Class CAozora
    Partial Public Class CPageInfo

        Public Sub New(ByVal parent As CAozora)
            Me.Parent = parent
            MojiList = New ArrayList
            RubiList = New ArrayList
            ' The three lookup tables are built only while chkNum is still Nothing, so later
            ' constructions keep the existing arrays; chkRoma and chkKigo are set in the same step
            ' without their own check.
            If chkNum Is Nothing Then
                chkNum = Split("0,1,2,3,4,5,6,7,8,9,０,１,２,３,４,５,６,７,８,９,〇,一,二,三,四,五,六,七,八,九,十", ",")
                chkRoma = Split("Ⅰ,Ⅱ,Ⅲ,Ⅳ,Ⅴ,Ⅵ,Ⅶ,Ⅷ,Ⅸ,Ⅹ,Ⅺ,Ⅻ,ⅰ,ⅱ,ⅲ,ⅳ,ⅴ,ⅵ,ⅶ,ⅷ,ⅸ,ⅹ", ",")
                chkKigo = Split("＝,≠,≒,＜,＞,≦,≧,→,←,⇒,⇔,～,〜,…,‥", ",")
            End If
            If AoFontfile Is Nothing Then
                ' ReDim with upper bound 3 gives four elements, indices 0 to 3, for both
                ' AoFontfile and bf, and runs only when AoFontfile is Nothing, so existing arrays
                ' are kept.
                ReDim AoFontfile(3)
                ReDim bf(3)
            End If
        End Sub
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
