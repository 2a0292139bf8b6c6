Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' In Visual Basic the field initializers of this class run before the body of this
    ''' constructor. So every default above, including the three child forms, already exists when
    ''' InitializeComponent builds the controls, and anything it reads from these fields sees those
    ''' defaults.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' components is Nothing when the designer placed nothing that needs it, and the check
            ' keeps that case from failing. disposing is False on the finalizer path, where other
            ' managed objects must not be touched.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' This sits in Finally so the base form still releases its handle and child controls
            ' even when components.Dispose throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。

    ''' <summary>
    ''' システムのプライオリティ
    ''' </summary>
    Public intPriority As ePriority = ePriority.Normal
    ''' <summary>
    ''' プレビュー表示をフィットするかどうか
    ''' </summary>
    Public bFitPreview As Boolean = True
    ''' <summary>
    ''' プレビュー表示をトリミングするかどうか
    ''' </summary>
    Public bViewTrim As Boolean = True
    ''' <summary>
    ''' 画像のプレビュー
    ''' </summary>
    Public bPreviewPic As Boolean = False
    ''' <summary>
    ''' 1ページ目を表示するかどうか
    ''' </summary>
    Public SelOdd As Integer = 0
    ''' <summary>
    ''' プレビュー画像の配列
    ''' </summary>
    Public PreviewList As ArrayList = New ArrayList
    Public OutputImages As Integer = 20
    ''' <summary>
    ''' 処理中かどうか
    ''' </summary>
    Public bBusy As Boolean = False
    ''' <summary>
    ''' 一時停止フラグ
    ''' </summary>
    Public bPause As Boolean = False
    ''' <summary>
    ''' 処理中止フラグ
    ''' </summary>
    Public bStop As Boolean = False
    ''' <summary>
    ''' 画像がデータが白黒かどうか調べているか
    ''' </summary>
    Private bDoIsColor As Boolean = False

    ''' <summary>
    ''' アウトラインフォーム
    ''' </summary>
    Private fOutline As frmOutline = New frmOutline
    ''' <summary>
    ''' テキストビューアーフォーム
    ''' </summary>
    Private fViewText As New frmViewText
    ''' <summary>
    ''' トリミングフォーム
    ''' </summary>
    Private fTriming As New frmTriming

    ''' <summary>
    ''' フォルダの固定Flag
    ''' </summary>
    Private bFixedFoolder As Boolean = False
    ''' <summary>
    ''' フォルダの固定値
    ''' </summary>
    Private FixedFolder As String = ""
    ''' <summary>
    ''' 青空文庫形式のテキストか
    ''' </summary>
    Private bIsAozoraText As Boolean = False

    ''' <summary>
    ''' 入力フォルダ
    ''' </summary>
    Private m_InputFolder As String = ""
    ''' <summary>
    ''' 変換するアーカイブのパス
    ''' </summary>
    Public m_ArchiveFile As String = ""
    ''' <summary>
    ''' 変換するテキストファイルのパス
    ''' </summary>
    Private m_TextFile As String = ""
    ''' <summary>
    ''' 出力ファイルのパス
    ''' </summary>
    Private m_OutputFile As String = ""
    ''' <summary>
    ''' 出力するフォルダのパス
    ''' </summary>
    Private m_OutputFolder As String = ""
    ''' <summary>
    ''' ソート後、通し番号のカウントの為の、フォルダパス
    ''' </summary>
    Private m_SubFolder As String = ""
    ''' <summary>
    ''' サブフォルダも対象にするかどうか
    ''' </summary>
    Public bInputSubfolder As Boolean = True
    ''' <summary>
    ''' 一時ファイルを使用しているか？
    ''' </summary>
    Public bHttpTemp As Boolean = False
    ''' <summary>
    ''' 配布する、一時ファイル
    ''' </summary>
    Public HttpTempFile As String = ""
    ''' <summary>
    ''' ダウンロードファイル及び、キャッシュファイル
    ''' </summary>
    Private HttpDownloadList As New Hashtable
    ''' <summary>
    ''' 一時ファイル削除予定リスト
    ''' </summary>
    Private EraseRequsetTempFile As New ArrayList
    ''' <summary>
    ''' AzWin32からドロップされた(実行形式の場合、ドラック後にコンソールが立ち上がる？)
    ''' </summary>
    Public bIEDrop As Boolean = False
    ''' <summary>
    ''' 入力ファイルの種類
    ''' </summary>
    Public FileMode As eFileMode = eFileMode.Dir
    ''' <summary>
    ''' 出力形式
    ''' </summary>
    Private OutputMode As eOutputMode = eOutputMode.LRF
    ''' <summary>
    ''' アーカイブの出力方法
    ''' </summary>
    Private OutputArcMode As Arc.eArcMode = Arc.eArcMode.File
    ''' <summary>
    ''' ロードされたプロジェクトファイルのパス
    ''' </summary>
    Public ProjectFile As String = ""
    ''' <summary>
    ''' プロジェクトファイルに記載されていた出力先ファイル名 (UI部分の処理で使う)
    ''' </summary>
    Public ProjectOutputFile As String = ""
    ''' <summary>
    ''' ソート順
    ''' </summary>
    Private m_SortMode As String = ""
    ''' <summary>
    ''' デフォルトで使用するソート方法
    ''' </summary>
    Public DefaultSortMode As eSortMode = eSortMode.PATH_FILE
    ''' <summary>
    ''' デフォルトで使用する降順ソート
    ''' </summary>
    Public DefaultSortDescending As Boolean = False

    ''' <summary>
    ''' 外字表
    ''' </summary>
    Public GaijiTable As New CGaiji
    ''' <summary>
    ''' アクセント記号表
    ''' </summary>
    Public AccentTable As New CAccent
    ''' <summary>
    ''' 青空文庫販促全般(プレビュー用)
    ''' </summary>
    Public Aozora As New CAozora
    ''' <summary>
    ''' 青空文庫カード作成用
    ''' </summary>
    Public AozoraCard As New CAozoraCard
    ''' <summary>
    ''' LRF変換後、ファイルを開く
    ''' </summary>
    Public bAozoraOpen As Boolean = True
    ''' <summary>
    ''' LRF変換後、インターネット上に変換したファイルをアップロードする
    ''' </summary>
    Public bAozoraConv As Boolean = False
    ''' <summary>
    ''' LRF変換後、インターネット上に変換したファイルをアップロードする(カード入力)
    ''' </summary>
    Public bAozoraInfo As Boolean = True

    ''' <summary>
    ''' AozoraをPDFとする
    ''' </summary>
    Public PdfAozoraPrint As Boolean = False
    ''' <summary>
    ''' PDFの作成にiTextSharpを使う
    ''' </summary>
    Public PdfiTextSharp As Boolean = True
    Public PdfPrinterName As String = ""
    ''' <summary>
    ''' The paper is chosen by its name string rather than by a size, and Letter is the start-up
    ''' choice.
    ''' </summary>
    Public PdfPagerName As String = "Letter"

    ''' <summary>
    ''' The text after the comma picks a face inside the TrueType collection (.ttc) file. iTextSharp
    ''' needs a .ttc font named with this index, and 0 is the first face in the file. Body text,
    ''' ruby and bold all start on the same collection and face.
    ''' </summary>
    Public PdfiText_TextFont As String = "msmincho.ttc,0"
    Public PdfiText_RubyFont As String = "msmincho.ttc,0"
    Public PdfiText_BoldFont As String = "msmincho.ttc,0"
    ''' <summary>
    ''' Only the Gothic font starts on a different collection. It still uses face index 0, so the
    ''' same path-comma-index form applies.
    ''' </summary>
    Public PdfiText_GothicFont As String = "msgothic.ttc,0"

    ''' <summary>
    ''' These start out holding the same four strings as the fields above, so reading them back
    ''' restores the start-up fonts. If a default font is changed, change the matching working field
    ''' too, or the first run and a restore will disagree.
    ''' </summary>
    Public PdfiText_TextFont_Default As String = "msmincho.ttc,0"
    Public PdfiText_RubyFont_Default As String = "msmincho.ttc,0"
    Public PdfiText_BoldFont_Default As String = "msmincho.ttc,0"
    Public PdfiText_GothicFont_Default As String = "msgothic.ttc,0"


    ''' <summary>
    ''' PDFの白黒圧縮の規則
    ''' </summary>
    Public PdfFaxlevel As Integer = 2
    ''' <summary>
    ''' PDF出力時、奇数頁を180°回転する
    ''' </summary>
    Public PdfRotate As Boolean = True

    ''' <summary>
    ''' 補完アルゴリズムの変数(印刷用)
    ''' </summary>
    Public intInterpolationMode As Integer = 7
    ''' <summary>
    ''' 補完アルゴリズムの変数(プレビュー用)
    ''' </summary>
    Public intInterpolationModePreview As Integer = 4
    ''' <summary>
    ''' 先頭から何ページプレビューするか
    ''' </summary>
    Public intPrevCount As Integer = 5
    ''' <summary>
    ''' テキストページのノンブル判定を、不規則位置にする
    ''' </summary>
    Public bErraticText As Boolean = True
    ''' <summary>
    ''' 図版ページの処理を、テキストページと揃える
    ''' </summary>
    Public bErraticPict As Boolean = False
    ''' <summary>
    ''' トリミングの微小移動を行うかどうか
    ''' </summary>
    Public bTriHosei As Boolean = True
    ''' <summary>
    ''' テキストページを縮小するかどうか
    ''' </summary>
    Public bPreScaleDown As Boolean = True
    ''' <summary>
    ''' テキストページを規定するファイルサイズをピクセルに変換した物
    ''' </summary>
    Public PreScaleDownSize As Integer = 1600
    ''' <summary>
    ''' 縮小するならば、実際の比率はいくつか
    ''' </summary>
    Private PreScaleFact As Double = 1
    ''' <summary>
    ''' 空白ページかと判定するモノクロ度の規定
    ''' </summary>
    Public intBWLevel As Integer = 192
    ''' <summary>
    ''' 空白判定をするノンブル領域
    ''' </summary>
    Public intInvelid As Integer = 5
    ''' <summary>
    ''' 無効判定をするノンブル領域
    ''' </summary>
    Public intInflate As Integer = 5
    ''' <summary>
    ''' ノンブル重複判定を、1/何、前後ページに存在するかどうか
    ''' </summary>
    Public intLimit As Integer = 25
    ''' <summary>
    ''' 移動平均を採用する際の、最大移動許容ピクセル
    ''' </summary>
    Public intLimitPix As Integer = 100
    ''' <summary>
    ''' 上記指定の有効化
    ''' </summary>
    Public bLimitPix As Boolean = False
    ''' <summary>
    ''' ダストブラシサイズ
    ''' </summary>
    Public intDust As Integer = 2
    ''' <summary>
    ''' 洋装本が上綴じかどうか
    ''' </summary>
    Public bTopReverse As Boolean = True
    ''' <summary>
    ''' LRFのバックアップを保持するかどうか
    ''' </summary>
    Public bLrfBackup As Boolean = True
    ''' <summary>
    ''' 目に青列を印加するかどうか
    ''' </summary>
    Public intFakeColor_text As Integer = 0
    ''' <summary>
    ''' 目に青列を印加するかどうか
    ''' </summary>
    Public intFakeColor_Pict As Integer = 0
    ''' <summary>
    ''' 目に青列を変換するかどうか
    ''' </summary>
    Public intFakeColor_Proc_text As Integer = 0
    ''' <summary>
    ''' 目に青列を変換するかどうか
    ''' </summary>
    Public intFakeColor_Proc_Pict As Integer = 0
    ''' <summary>
    ''' RGBの混色 (青列強制)
    ''' </summary>
    Public bRGBW As Boolean = False
    ''' <summary>
    ''' 背景色
    ''' </summary>
    Public colBackColor As Color = Color.White
    ''' <summary>
    ''' 文字色
    ''' </summary>
    Public colForeColor As Color = Color.Black

    ''' <summary>
    ''' 文章画像のMime
    ''' </summary>
    Public strDOC_Mime_text As String = "JPEG"
    ''' <summary>
    ''' 図画像のMime
    ''' </summary>
    Public strDOC_Mime_Pict As String = "JPEG"
    ''' <summary>
    ''' 文章画像のJpegQuality
    ''' </summary>
    Public intDOC_Quality_text As Integer = 80
    ''' <summary>
    ''' 図画像のJpegQuality
    ''' </summary>
    Public intDOC_Quality_Pict As Integer = 80
    ''' <summary>
    ''' 文章画像の深度
    ''' </summary>
    Public intDOC_Depth_text As Integer = 8
    ''' <summary>
    ''' 図画像の深度
    ''' </summary>
    Public intDOC_Depth_Pict As Integer = 24
    ''' <summary>
    ''' 文章画像のディザー
    ''' </summary>
    Public intDOC_Dither_text As Integer = 0
    ''' <summary>
    ''' 図画像のディザー
    ''' </summary>
    Public intDOC_Dither_Pict As Integer = 0
    ''' <summary>
    ''' 文章画像の際下限
    ''' </summary>
    Public sngDOC_Bound_text As Single = 0
    ''' <summary>
    ''' 図画像の際下限
    ''' </summary>
    Public sngDOC_Bound_pict As Single = 0
    ''' <summary>
    ''' 下地をトリミングするかどうか
    ''' </summary>
    Public DOC_Figure_UnTrim As Boolean = True
    ''' <summary>
    ''' 文章画像のグレースケール処理
    ''' </summary>
    Public intDOC_GrayMode_text As Integer = 1
    ''' <summary>
    ''' 図画像のグレースケール処理
    ''' </summary>
    Public intDOC_GrayMode_pict As Integer = 1
    ''' <summary>
    ''' 文章画像にレベル補正を適用するかどうか
    ''' </summary>
    Public DOC_AutoLevel_text As Boolean = False
    ''' <summary>
    ''' 文章画像のレベル補正規則
    ''' </summary>
    Public DOC_Level_text As New CLevel(0, 127, 255)
    ''' <summary>
    ''' 図画像のレベル補正規則
    ''' </summary>
    Public DOC_Level_pict As New CLevel(0, 127, 255)
    ''' <summary>
    ''' レベル補正、ガンマ、シャープネスを一括処理する？
    ''' </summary>
    Public bGlobalSetting As Boolean = True
    ''' <summary>
    ''' 文章画像にガンマ補正を適用するかどうか
    ''' </summary>
    Public DOC_bGamma_text As Boolean = True
    ''' <summary>
    ''' 図画像にガンマ補正を適用するかどうか
    ''' </summary>
    Public DOC_bGamma_pict As Boolean = True
    ''' <summary>
    ''' 文章画像の補正数
    ''' </summary>
    Public DOC_Gamma_text As Single = 1.6
    ''' <summary>
    ''' 図画像の補正数
    ''' </summary>
    Public DOC_Gamma_pict As Single = 1.6
    ''' <summary>
    ''' 文章画像にシャープネス処理を適用するかどうか
    ''' </summary>
    Public DOC_bSharp_text As Boolean = False
    ''' <summary>
    ''' 図画像にシャープネス処理を適用するかどうか
    ''' </summary>
    Public DOC_bSharp_pict As Boolean = False
    ''' <summary>
    ''' 文章画像へのシャープネス処理の深度
    ''' </summary>
    Public DOC_Sharp_text As Integer = 3
    ''' <summary>
    ''' 図画像へのシャープネス処理の深度
    ''' </summary>
    Public DOC_Sharp_pict As Integer = 3
    ''' <summary>
    ''' 表紙は標準トリミングをキャンセル
    ''' </summary>
    Public DOC_Cover_PreTrim_Cancel As Boolean = True
    ''' <summary>
    ''' テキストのデフォルト・スタートトリミング
    ''' </summary>
    Public DOC_PreTrim_text_Start() As CLTRB = {New CLTRB(0, 0, 0, 0), New CLTRB(0, 0, 0, 0)}
    ''' <summary>
    ''' テキストのデフォルト・エンドトリミング
    ''' </summary>
    Public DOC_PreTrim_text_End() As CLTRB = {New CLTRB(0, 0, 0, 0), New CLTRB(0, 0, 0, 0)}
    ''' <summary>
    ''' テキストのデフォルト・ドットコントロール
    ''' </summary>
    Public DOC_PreTrim_pix_text As Boolean = True
    ''' <summary>
    ''' テキストのデフォルト・フレキシブルトリミング
    ''' </summary>
    Public DOC_PreTrim_Flexible_text() As Boolean = {False, False}
    ''' <summary>
    ''' 図版のデフォルト・スタートトリミング
    ''' </summary>
    Public DOC_PreTrim_pict_Start() As CLTRB = {New CLTRB(0, 0, 0, 0), New CLTRB(0, 0, 0, 0)}
    ''' <summary>
    ''' 図版のデフォルト・エンドトリミング
    ''' </summary>
    Public DOC_PreTrim_pict_End() As CLTRB = {New CLTRB(0, 0, 0, 0), New CLTRB(0, 0, 0, 0)}
    '図版トリミングのドットコントール
    Public DOC_PreTrim_pix_pict As Boolean = True
    ''' <summary>
    ''' 図版のデフォルト・フレキシブルトリミング
    ''' </summary>
    Public DOC_PreTrim_Flexible_pict() As Boolean = {False, False}
    ''' <summary>
    ''' テキストのポステリア
    ''' </summary>
    Public DOC_PostTrim_text As New CLTRB(0, 0, 0, 0)
    ''' <summary>
    ''' テキストポステリアのドットコントロール
    ''' </summary>
    Public DOC_PostTrim_pix_text As Boolean = True
    ''' <summary>
    ''' 図版のポステリア
    ''' </summary>
    Public DOC_PostTrim_pict As New CLTRB(0, 0, 0, 0)
    '図版ポステリアのドットコントロール
    Public DOC_PostTrim_pix_pict As Boolean = True
    ''' <summary>
    ''' テキストのヨハク幅
    ''' </summary>
    Public DOC_Yohaku_text As New CLTRB(0, 0, 0, 0)
    ''' <summary>
    ''' テキストヨハクのドットコントロール
    ''' </summary>
    Public DOC_Yohaku_pix_text As Boolean = True
    ''' <summary>
    ''' 図版のヨハク幅
    ''' </summary>
    Public DOC_Yohaku_pict As New CLTRB(0, 0, 0, 0)
    '図版ヨハクのドットコントロール
    Public DOC_Yohaku_pix_pict As Boolean = True
    ''' <summary>
    ''' マージン最適化をテキストに適用するかどうか
    ''' </summary>
    Public DOC_bAnalyzePrio_Text As Boolean = True
    ''' <summary>
    ''' マージン最適化を図版に適用するかどうか
    ''' </summary>
    Public DOC_bAnalyzePrio_Pict As Boolean = True
    ''' <summary>
    ''' テキストのマージン最適化
    ''' </summary>
    Public DOC_AnalyzePrio_Text As eAnalyzePrio = eAnalyzePrio.SimpleCrop
    ''' <summary>
    ''' 図版のマージン最適化
    ''' </summary>
    Public DOC_AnalyzePrio_Pict As eAnalyzePrio = eAnalyzePrio.SimpleCrop
    ''' <summary>
    ''' 何ドットx何ドットが
    ''' </summary>
    Public intDOC_BoldLevelX_text As Integer = 1
    ''' <summary>
    ''' 何ドットy何ドット以上
    ''' </summary>
    Public intDOC_BoldLevelY_text As Integer = 1
    ''' <summary>
    ''' 上記規則の重さ (独自規定)
    ''' </summary>
    Public intDOC_BoldWeight_text As Integer = 255
    ''' <summary>
    ''' 左右印刷用の左側開始位置 (PDF)
    ''' </summary>
    Public sngHalfOffset1S As Single = 0
    ''' <summary>
    ''' 左右印刷用の左側終了位置 (PDF)
    ''' </summary>
    Public sngHalfOffset1E As Single = 50
    ''' <summary>
    ''' 左右印刷用の奇数偶数頁が異なる。右側開始位置 (PDF)
    ''' </summary>
    Public sngHalfOffset2S As Single = 50
    ''' <summary>
    ''' 左右印刷用の奇数偶数頁が異なる。右側終了位置 (PDF)
    ''' </summary>
    Public sngHalfOffset2E As Single = 100
    ''' <summary>
    ''' テンプレートの配列
    ''' </summary>
    Public PlateList As New ArrayList
    ''' <summary>
    ''' 選択されているテンプレートの位置
    ''' </summary>
    Public intSelectPlate As Integer = 0
    ''' <summary>
    ''' 奇数偶数が異なるテンプレート間のマージン境界
    ''' </summary>
    Public sngShakenWidth As Single = 15.0F
    ''' <summary>
    ''' 用紙幅
    ''' </summary>
    Public sngPlateWidth As Single = 105.0F
    ''' <summary>
    ''' 用紙高さ
    ''' </summary>
    Public sngPlateHeight As Single = 148.0F
    ''' <summary>
    ''' マージン最適化の際、前後のページが使えると判断する、ドット数
    ''' </summary>
    Public sngHalfAdmissible As Single = 1.1
    ''' <summary>
    ''' ノンブル判定レベル
    ''' </summary>
    Public intAnaLevel As Integer = 2
    ''' <summary>
    ''' 自由設定上記設定を行うかどうか
    ''' </summary>
    Public bAutoAnaPrio As Boolean = False
    ''' <summary>
    ''' ノンブル位置移動を行うかどうか
    ''' </summary>
    Public bNombreTrans As Boolean = True
    ''' <summary>
    ''' ノンブルの寄せ位置
    ''' </summary>
    Public intNombrePos As eノンブル配置 = eノンブル配置.左右下
    ''' <summary>
    ''' ノンブル重複を用紙幅の1/4で行うかどうか
    ''' </summary>
    Public bNombreYohaku As Boolean = True
    ''' <summary>
    ''' LRFの全ファイルを画像ファイルで作成するかどうか
    ''' </summary>
    Public bAutoFigure As Boolean = False
    ''' <summary>
    ''' カラー画像を残すかどうか
    ''' </summary>
    Public bIsColor As Boolean = True
    ''' <summary>
    ''' カラー判断基準
    ''' </summary>
    Public intColorCheckLevel As Integer = 20
    ''' <summary>
    ''' カラー判断割合％
    ''' </summary>
    Public intColorLimit As Integer = 10
    ''' <summary>
    ''' 強制的にカラー画像を白黒にするかどうか
    ''' </summary>
    Public bIsFigCompulsion As Boolean = False
    ''' <summary>
    ''' PDFを白黒にするかどうか
    ''' </summary>
    Public bIsPDFColor As Boolean = False
    ''' <summary>
    ''' 押絵のファイル名
    ''' </summary>
    Public FigFilenameChar As String = "C,c"
    ''' <summary>
    ''' 青空文庫形式の先頭で、副題を設定するかどうか
    ''' </summary>
    Public bAozoraTitle As Boolean = True
    ''' <summary>
    ''' 文字のアンチエイリアスレベル
    ''' </summary>
    Public intTextAntiAliasHint As Integer = 4
    ''' <summary>
    ''' 外字をLRFのメモとして追加するか
    ''' </summary>
    Public bGaijiMemo As Boolean = False
    ''' <summary>
    ''' 読み位置の設定レベル
    ''' </summary>
    Public intYomiParse As eParse = eParse.None
    ''' <summary>
    ''' 読み付きの場合、分かち書きを行う
    ''' </summary>
    Public bYomiWakati As Boolean = True
    ''' <summary>
    ''' カタカナの読みを平仮名に変換するかどうか
    ''' </summary>
    Public bAutoYomi As Boolean = True
    ''' <summary>
    ''' ローマ字の変換方式を使うかどうか
    ''' </summary>
    Public bAutoRoma As Boolean = False
    ''' <summary>
    ''' ローマ字化するかどうか
    ''' </summary>
    Public bOutlineRoma As Boolean = False
    ''' <summary>
    ''' 括弧を付与するかどうか
    ''' </summary>
    Public bTrimKakko As Boolean = True
    ''' <summary>
    ''' タイトル後ろに、巻を付けるかどうか
    ''' </summary>
    Public bVolume As Boolean = True
    ''' <summary>
    ''' タイトルを書き換える？
    ''' </summary>
    Public bChangeTitle As Boolean = False
    ''' <summary>
    ''' 初期値
    ''' </summary>
    Public intInitial As Integer = 0
    ''' <summary>
    ''' テキスト形式の場合の表題の読み(フォーム)
    ''' </summary>
    Public bDocTitleReading As Boolean = False
    ''' <summary>
    ''' テキスト形式の場合の著者の読み(フォーム)
    ''' </summary>
    Public bDocAuthorReading As Boolean = False
    ''' <summary>
    ''' 著者を取得するかどうか
    ''' </summary>
    Public bGetAuthor As Boolean = True
    ''' <summary>
    ''' 著者の囲い始め
    ''' </summary>
    Public strGetAuthorS As String = "["
    ''' <summary>
    ''' 著者の囲い終わり
    ''' </summary>
    Public strGetAuthorE As String = "]"
    ''' <summary>
    ''' 目次を作成するかどうか
    ''' </summary>
    Public bGetMokuji As Boolean = False
    ''' <summary>
    ''' 目次の囲い始め
    ''' </summary>
    Public strGetMokujiS As String = "["
    ''' <summary>
    ''' 目次の囲い終わり
    ''' </summary>
    Public strGetMokujiE As String = "]"
    ''' <summary>
    ''' 青空文庫形式のアウトラインを設定するかどうか
    ''' </summary>
    Public bAozoraOutline As Boolean = True
    ''' <summary>
    ''' 青空文庫形式のアウトラインの場所
    ''' </summary>
    Public intAozoraOutlineMode As CAozora.CPageInfo.eAozoraOutlineMode = CAozora.CPageInfo.eAozoraOutlineMode.Both
    ''' <summary>
    ''' 青空文庫形式の先頭文字を任意にする
    ''' </summary>
    Public intAozoraOutlineChar As Integer = 2
    ''' <summary>
    ''' 任意の上限値
    ''' </summary>
    Public intAozoraOutlineLimit As Integer = 5
    ''' <summary>
    ''' 読み込む量
    ''' </summary>
    Public intAozoraOutlineNum As Integer = 3
    ''' <summary>
    ''' ファイル名にページ番号を採用するかどうか
    ''' </summary>
    Public bFileNum As Boolean = True
    ''' <summary>
    ''' 先頭文字
    ''' </summary>
    Public strFileTop As String = "P"
    ''' <summary>
    ''' 桁数
    ''' </summary>
    Public intFileNum As Integer = 5
    ''' <summary>
    ''' ページ番号を逆順番号にする？
    ''' </summary>
    Public bFileNumReverse As Boolean = False
    ''' <summary>
    ''' アーカイブを問わず、常にフォルダをアーカイブする？
    ''' </summary>
    Public bMakeFolder As Boolean = False
    ''' <summary>
    ''' ファイルを一旦LRFに出してからアーカイブする？
    ''' </summary>
    Public bZipLaterComp As Boolean = True
    ''' <summary>
    ''' LHAファイルの圧縮率
    ''' </summary>
    Public strLHA_Comp As String = "0"
    ''' <summary>
    ''' ZIPファイルの圧縮率
    ''' </summary>
    Public strZIP_Comp As String = "0"
    ''' <summary>
    ''' 圧縮ファイル名にパス情報を残す
    ''' </summary>
    Public bZipKakko As Boolean = True
    ''' <summary>
    ''' Kindleの圧縮率
    ''' </summary>
    Public strKindle_Comp As String = "1"
    ''' <summary>
    ''' アーカイブのデフォルトの優先順
    ''' </summary>
    Public intArcPrio As eArcPrio = eArcPrio.Auto
    ''' <summary>
    ''' CBZかCBRの優先順
    ''' </summary>
    Public intLhaOrCbz As Integer = 1
    ''' <summary>
    ''' Kindleの風呂敷制限をするかどうか
    ''' </summary>
    Public IsKindleCorner As Boolean = True
    ''' <summary>
    ''' Kindleの風呂敷の色
    ''' </summary>
    Public KindleCorner As Color = Color.LightGray
    ''' <summary>
    ''' Kindleの風呂敷の位置
    ''' </summary>
    Public intKindleCorner As Integer = 1
    ''' <summary>
    ''' 選択されたKindle本体のアドレス
    ''' </summary>
    Public SelKindleDrive As String = ""
    ''' <summary>
    ''' Kindle版エクスポート
    ''' </summary>
    Public bKindleManga As Boolean = False
    ''' <summary>
    ''' ePub形式をリーバースする場合
    ''' </summary>
    Public bEPubReverse As Boolean = False
    ''' <summary>
    ''' Kepub化を行う場合
    ''' </summary>
    Public bKepubEpub As Boolean = False
    ''' <summary>
    ''' テキストファイルのパス情報区切り優先度(int型に、横方向文字数が代入)
    ''' </summary>
    Public intSplitDocLine = 50
    ''' <summary>
    ''' テキストファイルのパス情報区切り優先度(縦方向行数)
    ''' </summary>
    Public intSplitDocCol As Integer = 3
    ''' <summary>
    ''' テキストファイルのパス情報区切り文字
    ''' </summary>
    Public strSplitDocBind As String = "_"
    ''' <summary>
    ''' 文章の設定インスタンス
    ''' </summary>
    Public DOC_DocInfo As New CDocInfo
    ''' <summary>
    ''' 名称テンプレート
    ''' </summary>
    Public DOC_FileTemplate As String = "[%a] %t"
    ''' <summary>
    ''' PDfからファイルを作り出す場合のパス
    ''' </summary>
    Public PDF2FILE_OutputPath As String = ""
    ''' <summary>
    ''' PDF2FILEの方法
    ''' </summary>
    Public PDF2FILE_Mixmode As CPDFdump.eMixMode = CPDFdump.eMixMode.mix
    ''' <summary>
    ''' PDF2FILEのクオリティ
    ''' </summary>
    Public PDF2FILE_Quality As Integer = 80
    ''' <summary>
    ''' PDF2FILEフラグ(グレースケール)
    ''' </summary>
    Public PDF2FILE_bGrayscale As Boolean = True
    ''' <summary>
    ''' PDF2FILEフラグ(Fax変換)
    ''' </summary>
    Public PDF2FILE_bFax As Boolean = False
    ''' <summary>
    ''' PDF2FILEフラグ(偶数ページ回転)
    ''' </summary>
    Public PDF2FILE_bRotate As Boolean = True
    ''' <summary>
    ''' PDF2FILEフラグ(ページ名称変換)
    ''' </summary>
    Public PDF2FILE_bRenum As Boolean = True
    ''' <summary>
    ''' PDF2FILEフラグ(ページ内トリミング)
    ''' </summary>
    Public PDF2FILE_bPageAna As Boolean = True
    ''' <summary>
    ''' PDF2FILEトリミングレベル
    ''' </summary>
    Public PDF2FILE_intAnaLevel As Integer = 1
    ''' <summary>
    ''' PDF2FILE目次優先度
    ''' </summary>
    Public PDF2FILE_intAnalyzePrio As eAnalyzePrio = eAnalyzePrio.NovelOnly

    ''' <summary>
    ''' 字の幅を設定する
    ''' </summary>
    Public AnaNovel_NOVEL_初期仮定文字幅 As Integer = 50
    ''' <summary>
    ''' 字の可読限界のモノクロ度
    ''' </summary>
    Public AnaNovel_NOVEL_モノクロ評価CH As Integer = 0
    ''' <summary>
    ''' 処理制限
    ''' </summary>
    Public AnaNovel_NOVEL_傾き補正下限 As Double = 0.05
    ''' <summary>
    ''' 処理制限
    ''' </summary>
    Public AnaNovel_NOVEL_傾き補正上限 As Double = 5
    ''' <summary>
    ''' 上下の隣接する文字群幅
    ''' </summary>
    Public AnaNovel_NOVEL_暫定_上下グループ融合割合 As Single = 1.25
    ''' <summary>
    ''' 一文字以上うか行群を消すかどうか
    ''' </summary>
    Public AnaNovel_NOVEL_暫定_一文字行グループ削除 As Boolean = True

    ''' <summary>
    ''' コミックの傾き補正基準
    ''' </summary>
    Public AnaComic_COMIC_傾き補正基準 As CComicAnalyze.eLine = CComicAnalyze.eLine.両方
    ''' <summary>
    ''' コミックののど判定
    ''' </summary>
    Public AnaComic_COMIC_のど基準 As CComicAnalyze.ePage = CComicAnalyze.ePage.偶数ページ
    ''' <summary>
    ''' コミックの可読限界のモノクロ度
    ''' </summary>
    Public AnaComic_COMIC_モノクロ評価CH As Integer = 0
    ''' <summary>
    ''' 処理制限
    ''' </summary>
    Public AnaComic_COMIC_傾き補正下限 As Double = 0.05
    ''' <summary>
    ''' 処理制限
    ''' </summary>
    Public AnaComic_COMIC_傾き補正上限 As Double = 2
    ''' <summary>
    ''' ヘッダートリメを行うかどうか
    ''' </summary>
    Public AnaComic_COMIC_HedderTrim As Boolean = True
    ''' <summary>
    ''' ノンブル位置が前後のページと同じならばトリミングするかどうか
    ''' </summary>
    Public AnaComic_COMIC_NombreTrim As Boolean = True

    ''' <summary>
    ''' Test用の新規マージン最適化の使用を表すFlag
    ''' </summary>
    Public Test_bNewNovelAnalyze As Boolean = False

    ''' <summary>
    ''' 文字太さ
    ''' </summary>
    Public Test_ComicBoldLine As Integer = 1
    ''' <summary>
    ''' 線あり
    ''' </summary>
    Public Test_ComicLined As Boolean = False
    ''' <summary>
    ''' コマ分割
    ''' </summary>
    Public Test_KomaSplit As Boolean = True
    ''' <summary>
    ''' 左右統合3ページの組み合わせ
    ''' </summary>
    Public Test_Bind4 As Boolean = False
    ''' <summary>
    ''' Testコミック選択
    ''' </summary>
    Public Test_intComicSelect As Integer = 0


    ''' <summary>
    ''' テキストを先に処理
    ''' </summary>
    Public bTextAozoraPrio As Boolean = False

    ''' <summary>
    ''' XHTML形式
    ''' </summary>
    Public TextAozora_AozoraTag As Boolean = True
    ''' <summary>
    ''' メモの消去
    ''' </summary>
    Public TextAozora_MemoDelete As Boolean = True
    ''' <summary>
    ''' ルビのタイプ
    ''' </summary>
    Public TextAozora_RubyMode As Integer = 2
    ''' <summary>
    ''' ルビの削除
    ''' </summary>
    Public TextAozora_bRubyHan As Boolean = True
    ''' <summary>
    ''' RSSリンクの削除
    ''' </summary>
    Public TextAozora_bRssLink As Boolean = True
    ''' <summary>
    ''' 広告タグを解析
    ''' </summary>
    Public TextAozora_bAdSkip As Boolean = True
    ''' <summary>
    ''' 図の取得
    ''' </summary>
    Public TextAozora_bRssFigure As Boolean = True
    ''' <summary>
    ''' 下線を設定するファイルサイズ
    ''' </summary>
    Public TextAozora_RssFigUnderSize As Integer = 150
    ''' <summary>
    ''' デフォルト・フォントフェース
    ''' </summary>
    Public TextAozora_FontFace As String = "res:///Data/fonts/ipagp-mona.ttf"
    ''' <summary>
    ''' デフォルト・フォントサイズ
    ''' </summary>
    Public TextAozora_FontSize As String = "medium"
    ''' <summary>
    ''' デフォルト・線幅
    ''' </summary>
    Public TextAozora_LineWeight As String = "1.5"
    ''' <summary>
    ''' デフォルト・上余白
    ''' </summary>
    Public TextAozora_MarTop As String = "0em"
    ''' <summary>
    ''' デフォルト・下余白
    ''' </summary>
    Public TextAozora_MarBottom As String = "0em"
    ''' <summary>
    ''' デフォルト・右余白
    ''' </summary>
    Public TextAozora_MarRight As String = "0em"
    ''' <summary>
    ''' Shiftsjisにダウングレードする
    ''' </summary>
    Public TextAozora_bShiftJis As Boolean = False
    ''' <summary>
    ''' テキスト形式の分割ノードサイズ
    ''' </summary>
    Public TextAozora_BoundSize As Integer = 100
    ''' <summary>
    ''' テキスト形式の前後図版の区分け
    ''' </summary>
    Public TextAozora_bFigPageBreak As Boolean = True
    ''' <summary>
    ''' テキスト形式のファイルサイズを分割する
    ''' </summary>
    Public TextAozora_FileLimit As Integer = 50000
    ''' <summary>
    ''' プレビュー上限行数
    ''' </summary>
    Public TextAozora_PreviewLine As Integer = 500

    ''' <summary>
    ''' ドラッグされてきた際の出力先
    ''' </summary>
    Public AozoraBatch_OutputPath As String = ""
    ''' <summary>
    ''' ドラッグされてきた際の処理方式(プロファイル名)
    ''' </summary>
    Public AozoraBatch_Profile As String = ""
    ''' <summary>
    ''' テキスト形式を出力するかどうか
    ''' </summary>
    Public AozoraBatch_bText As Boolean = False
    Public AozoraBatch_AuthorFolder As Boolean = True
    ''' <summary>
    ''' The batch output kind is held as a string rather than as eOutputMode like OutputMode, so a
    ''' misspelt value is not caught when compiling.
    ''' </summary>
    Public AozoraBatch_FileMode As String = "PDF"

    ''' <summary>
    ''' ロック方式
    ''' </summary>
    Public _WHLockMode As eModeWH = eModeWH.WH
    ''' <summary>
    ''' チェックボックス内でのメジアンフィルター処理が行われているか
    ''' </summary>
    Public _chkMedian_Checked As Boolean = False

    Private bOneClickSkip As Boolean = False

End Class
