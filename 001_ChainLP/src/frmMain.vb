' Declares the state of the main window: bitmaps for the preview before and after trimming, the
' selected tab of each settings panel, the name and size of a file taken from a source archive,
' images kept for printing, fixed column indices and file names, and copies of control settings.
' The controls are declared WithEvents, so any method marked Handles on one of them is attached
' when the field is assigned and detached when it is replaced. The Public fields can be read and
' changed by any code that holds a reference to the form.
Imports Microsoft.Win32
Imports System.IO
Imports enl

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    '内部設定

    '------------------------------
    'プレビュー処理振り分け
    '------------------------------
    '画像の表示サイズを決定する値
    Public m_PrePreview As Bitmap   'トリミング前のプレビュー
    ''' <summary>
    ''' Like m_PrePreview, this field starts as Nothing, so anything read before the first
    ''' assignment must be tested for it; a Bitmap holds a GDI+ resource that only Dispose releases.
    ''' </summary>
    Public m_Preview As Bitmap      ' [1] トリミング後のプレビュー

    ' ページの選択に使用する領域

    ' プレビュー画像列

    '------------------------------
    '処理中の情報
    '------------------------------

    '処理フラグ
    ''' <summary>
    ''' Both tab numbers start at 0, the first tab of their panels, until they are assigned.
    ''' </summary>
    Public SelectSettingTabNum As Integer   '設定パネルで選択中のタブ
    ''' <summary>
    ''' This is separate from SelectSettingTabNum, so the two panels keep their tab choices
    ''' independently.
    ''' </summary>
    Public SelectSettingAozoraTabNum As Integer   '設定パネルでAozoraテキスト選択中のタブ

    '------------------------------
    'フォーム変数
    '-------------------------------

    '-------------------------------
    '入力ファイル
    '-------------------------------
    '入力ファイルのタイプ

    '-------------------------------
    '処理中ファイル名情報・その他のフラグ（ファイル操作）
    '-------------------------------
    Private m_SelArcFileName As String  'オリジナルアーカイブからのコピー元ファイル
    ''' <summary>
    ''' UInteger holds 0 to 4,294,967,295. With VB's default overflow checking, assigning a larger
    ''' Long such as a 5,000,000,000-byte FileInfo.Length raises OverflowException instead of
    ''' wrapping.
    ''' </summary>
    Private m_SelArcOriginalSize As UInteger 'コピー元の容量
    '--------------------------------
    '不可視印刷用
    Private m_TopPrint As Bitmap  ' 上側不可視印刷時に印刷する画像
    ''' <summary>
    ''' Like m_TopPrint, this field is Private and starts as Nothing, so only members of frmMain can
    ''' set it.
    ''' </summary>
    Private m_BackPrint As Bitmap  '裏面印刷の保持
    '印刷時使用用
    Public Const CELL_PIC = 0   '画像ファイル名称
    ''' <summary>
    ''' The CELL_ values are distinct and run from 0 through 7 with no gaps, naming eight slots;
    ''' renumbering one changes the slot that every use of that name reads.
    ''' </summary>
    Public Const CELL_FILE = 1 '画像実在アドレス
    Public Const CELL_MEMO = 2  'メモ型
    Public Const CELL_PATH = 3  'パス名
    Public Const CELL_SIZE = 4  'サイズ(解像度）
    Public Const CELL_FIGPATH = 5  'Livedoorの場合のオリジナル画像パス
    Public Const CELL_ROTATE = 6  'それぞれのセルの回転補正角度
    ''' <summary>
    ''' CELL_SORTFILE is the last index, 7, so a row addressed by these constants needs at least
    ''' eight slots.
    ''' </summary>
    Public Const CELL_SORTFILE = 7

    ''' <summary>
    ''' This is a bare file name with no folder, so any lookup resolves it against whatever
    ''' directory it is combined with at that point.
    ''' </summary>
    Public Const ITEXTSHARPDLL As String = "iTextSharp.LGPLv2.Core.dll"
    '------------------------------
    '共通
    '------------------------------
    Public Const KINDLEGEN As String = "kindlegen.exe"
    ''' <summary>
    ''' Because this is a .py script, running it needs a Python interpreter, unlike KINDLEGEN, which
    ''' is an .exe.
    ''' </summary>
    Public Const KINDLESTRIP As String = "kindlestrip.py"

    '設定ファイル
    Public Const DEFAULT_INI As String = "default.ini"
    ''' <summary>
    ''' Like DEFAULT_INI, this is a bare name, and its location depends on the directory it is
    ''' joined with.
    ''' </summary>
    Public Const RESOLUTION_INI As String = "resolution.ini"

    'ガイジ、アクセント
    Public Const GAIJI_INI As String = "gaiji.ini"
    Public Const ACCENT_INI As String = "accent.ini"

    'プレート・目次用ファイル
    Public Const PLETE_INI As String = "plate.ini"

    ''' <summary>
    ''' COVER_PIC and BACK_PIC are fixed names. String.Equals compares case-sensitively by default,
    ''' while Windows file names are not case-sensitive.
    ''' </summary>
    Public Const COVER_PIC As String = "cover.jpg"
    Public Const BACK_PIC As String = "back.jpg"

    ''' <summary>
    ''' The seven patterns are separated by semicolons and spell both jpeg/jpg and tiff/tif.
    ''' Directory.GetFiles takes only one pattern per call, so the string must be split on ';'
    ''' before it is used there.
    ''' </summary>
    Public Const FILEPAT As String = "*.jpeg;*.jpg;*.png;*.gif;*.tiff;*.tif;*.bmp"

    '外字テーブル
    Public fAozoraList As frmAozoraList

    ''' <summary>
    ''' This field is Nothing until assigned, and so is fAozoraList.
    ''' </summary>
    Public TextAozora As CTextAozora

    '------------------------------------
    '設定変数
    '------------------------------------
    'リサイズ補間モード

    '処理パラメータ

    ''白黒・測定関連


    '処理中モードと取り出しルール

    '解析方式

    'ノンブル

    ' 安定判定

    ' 全文章モードパラメータ


    '文書情報用
    'MakeBook用


    '共通出力フォルダの作成

    'アーカイブ優先度

    'docを小分割にする処理

    'PDF to file用設定

    '改行解析用モード

    Private AnaNovel_Filename As String

    'コミック解析用モード
    Private AnaComic_Filename As String

    '青空文庫モード設定

    '記憶保留用プロパティ
    Public _cmb2in1_SelectedIndex As e2in1
    ''' <summary>
    ''' These underscore fields hold copies of control values apart from the controls. Each starts
    ''' at its type's default until something stores into it: False for the Boolean fields, and 0
    ''' for the integer and enum fields, which means the enum member whose value is 0.
    ''' </summary>
    Public _chkPreSpace_Checked As Boolean
    Public _chkAutoRole_Checked As Boolean
    Public _cmbRotateFlipType_SelectedIndex As eRotateFlipType
    Public _chkAnaPrio_Checked As Boolean
    Public _cmdAnaPrio_SelectedIndex As eAnalyzePrio
    Public _cmdNombre_SelectedIndex As CNovelAnalyze.eノンブル種類
    ''' <summary>
    ''' These three are plain Integer, unlike the enum-typed indices above, so any value fits
    ''' without conversion, including the -1 a ComboBox reports when nothing is selected.
    ''' </summary>
    Public _cmdReadRole_SelectedIndex As Integer
    Public _cmbDirection_SelectedIndex As Integer
    Public _cmbRuler_SelectedIndex As Integer

#Region " Windows フォーム デザイナで生成されたコード "

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更してください。  
    'コード エディタを使って変更しないでください。
    Friend WithEvents radEpub As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' Each output format appears twice, as radEpub/mnuFileSaveEpub and radMobi/mnuFileSaveMobi;
    ''' the declarations themselves do not link the members of a pair.
    ''' </summary>
    Friend WithEvents mnuFileSaveEpub As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents radMobi As System.Windows.Forms.RadioButton
    Friend WithEvents mnuFileSaveMobi As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuToolBatchLP As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditSettingSave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditSettingLoad As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Fields named ToolStripMenuItemNN are separators here despite their names; the declared type,
    ''' ToolStripSeparator, is what counts.
    ''' </summary>
    Friend WithEvents ToolStripMenuItem12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents chkAutoLevel As System.Windows.Forms.CheckBox
    Friend WithEvents pnlPreviewInner As System.Windows.Forms.Panel
    Friend WithEvents mnuView As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewReal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewFit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem14 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuViewPreviewlist As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditSettingLoadofFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem16 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuToolPDF As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem17 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem15 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuPopup_Pict As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopup_Text As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem18 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' There are four rotation entries, for 0, 90, 270 and 180 degrees, declared out of numeric
    ''' order.
    ''' </summary>
    Friend WithEvents mnuPopup_0deg As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopup_90deg As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopup_270deg As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopup_180deg As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRotate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem19 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' NumericUpDown.Value is a Decimal, so storing it in an Integer needs a conversion, which
    ''' rounds or truncates depending on the function used.
    ''' </summary>
    Friend WithEvents numSharp As System.Windows.Forms.NumericUpDown
    Friend WithEvents ToolStripMenuItem21 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuPopup_ColorChk As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem22 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuKindle As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem23 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuSelectionAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem24 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuPopup_Up As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPopup_Down As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' tabPreview is a TabControl whose SelectedIndex follows the order its pages were added, not
    ''' the order of these field declarations.
    ''' </summary>
    Friend WithEvents tabPreview As System.Windows.Forms.TabControl
    Friend WithEvents tabPicture As System.Windows.Forms.TabPage
    Friend WithEvents tabText As System.Windows.Forms.TabPage
    Friend WithEvents txtAozora As System.Windows.Forms.TextBox
    Friend WithEvents mnuToolAozoraBatch As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem25 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' cmbWHLockMode is declared next to numWidth; as a ComboBox, its SelectedIndex is -1 until an
    ''' item is chosen.
    ''' </summary>
    Friend WithEvents cmbWHLockMode As System.Windows.Forms.ComboBox
    Friend WithEvents numWidth As System.Windows.Forms.NumericUpDown
    Friend WithEvents mnuPDF As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPDFSelect As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPDFImage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPDFPrint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPDFiText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFileTextPrint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileTextPreview As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem20 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuPdfDirectSetting As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem26 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuViewTrim As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkMedian As System.Windows.Forms.CheckBox
    Friend WithEvents ToolStripMenuItem27 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuTriming As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnFixedFolder As System.Windows.Forms.Button
    Friend WithEvents chkFixedFolder As System.Windows.Forms.CheckBox
    Friend WithEvents pnlFixedFolder As System.Windows.Forms.Panel
    Friend WithEvents Test1ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Test2ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileSaveCbz As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileUrl As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileNextUrl As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' A ToolStripSplitButton raises ButtonClick only when its face is pressed; pressing the arrow
    ''' part opens the drop-down instead, so code meant for the face alone should handle
    ''' ButtonClick.
    ''' </summary>
    Friend WithEvents btnFileNextUrl As System.Windows.Forms.ToolStripSplitButton
#End Region

End Class
