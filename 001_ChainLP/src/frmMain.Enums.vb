Imports System.Runtime.InteropServices

Partial Public Class frmMain

    '入力モード (Lha～Rar, LRF, PDF は Arc.eArcMode と同じ値)
    Public Enum eFileMode
        Dir = 0
        Lha = 1
        Zip = 2
        SevenZip = 3
        Rar = 4
        LRF = 8
        PDF = 9
        Text = 10
        HTML = 11
        XML = 12
        LZipTextFile = 2    'ZIP内のテキスト
    End Enum

    '出力モード (CImage2Doc.eOutputMode と同じ値)
    Public Enum eOutputMode
        File = 0
        Lha = 1
        Zip = 2
        SevenZip = 3
        LRF = 4
        PDF = 5
        ePub = 6
        Mobi = 7
        vPDF = 9
    End Enum

    'ソート順 (cmbSortMode の順)
    Public Enum eSortMode
        PATH_FILE = 0
        FILE = 1
        MEMO = 2
        PATH = 3
        SIZE = 4
        FIGPATH = 5
    End Enum

    Public Enum ePriority
        Idle = 0
        BelowNormal = 1
        Normal = 2
        AboveNormal = 3
        High = 4
    End Enum

    'ページ補正の優先順位 (cmdAnaPrio の順)
    Public Enum eAnalyzePrio
        Novel = 0           '小説優先
        Comic = 1           'コミック優先
        NovelOnly = 2       '小説のみ
        ComicOnly = 3       'コミックのみ
        SimpleCrop = 4      '余白除去のみ
        DeskewOnly = 5      '傾き補正のみ
        NombreOnly = 6      'ノンブル除去のみ
        None = 7            '補正なし
    End Enum

    'ノンブル配置 (cmdNombrePos の順)
    Public Enum eノンブル配置
        中央下 = 0
        左右下 = 1
        左右上 = 2
        なし = 3
    End Enum

    '読み解析 (cmbParse は None, MeCab, YahooApi, YahooRuby の順)
    Public Enum eParse
        None = 0
        MeCab = 1
        YahooApi = 2
        YahooRuby = 3
    End Enum

    '書庫内の優先 (cmbArcPrio の順)
    Public Enum eArcPrio
        Auto = 0
        Text = 1
        Pic = 2
        Dialog = 3
    End Enum

    'PDF読込方式 (設定のSelectedIndex+1)
    Public Enum ePdfReadMode
        Direct = 1
        iTextSharp = 2
    End Enum

    '2in1 (cmb2in1 の順)
    Public Enum e2in1
        None = 0
        R2L = 1             '右→左
        L2R = 2             '左→右
        R2LNoCover = 3      '右→左(表紙単独)
        L2RNoCover = 4      '左→右(表紙単独)
        T2B = 5             '上→下
        T2BNoCover = 6      '上→下(表紙単独)
        R2LCenter = 7       '右→左(中央寄せ)
        L2RCenter = 8       '左→右(中央寄せ)
    End Enum

    '回転・分割 (cmbRotateFlipType の順)
    Public Enum eRotateFlipType
        None = 0
        Rotate90 = 1
        Rotate180 = 2
        Rotate270 = 3
        FlipX = 4
        FlipY = 5
        SplitR2L = 6            '左右分割(右→左)
        SplitL2R = 7            '左右分割(左→右)
        SplitT2B = 8            '上下分割
        SplitR2LCover = 9       '左右分割(右→左・表紙単独)
        SplitL2RCover = 10      '左右分割(左→右・表紙単独)
        CoverHalfR2L = 11       'カバー半分個(右→左)
        CoverHalfL2R = 12       'カバー半分個(左→右)
        SplitR2LOverlap = 13    '左右分割(右→左・のりしろ)
        SaddleStitchingA = 14   '中綴じA
        SaddleStitchingB = 15   '中綴じB
    End Enum

    '幅高さ固定 (cmbWHLockMode の順)
    Public Enum eModeWH
        WH = 0          '縦横
        W = 1           '横のみ
        H = 2           '縦のみ
        Fill = 3        '縦横(余白)
        Shrink = 4      '縦横(縮小のみ)
        Original = 5    '元スケール
    End Enum

    Private myPriorityClass As ProcessPriorityClass = ProcessPriorityClass.Normal

    <StructLayout(LayoutKind.Sequential)>
    Public Structure COPYDATASTRUCT
        Public dwData As IntPtr
        Public cbData As Integer
        <MarshalAs(UnmanagedType.LPStr)> Public lpData As String
    End Structure

End Class
